' Reads and changes Active Directory objects through System.DirectoryServices. The four Exchange
' helpers take a server object, walk down three levels of child objects to its RPC-over-HTTP
' virtual directory, and read one attribute from it. They dispose every DirectoryEntry they
' enumerate. CreateContainer first proves write access with VerifyWriteContainer, then finds or
' adds the container and applies properties one at a time through SetProp. The search-result
' readers all build on GetSRProp. Diagnostic logging is controlled by shared state that the shared
' constructor sets once, before any member runs.
#Region "Import tags"
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Text
Imports Ellerix.CommonClasses.LDAP.Common
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Collections.Generic

#End Region

<Serializable>
Partial Public Class EllerixADHelperClass

#Region " SSL Offloading interface "
    ''' <summary>
    ''' Returns True only when bit 0 of msExchRpcHttpFlags is set on the server's RPC virtual
    ''' directory. A flags value of 5 gives 5 And 1 = 1, so the result is True; a value of 4 gives
    ''' 0, so it is False. Every missing level of the chain returns False.
    ''' </summary>
    Public Shared Function SSLOffloading(ByVal CAS As DirectoryEntry) As Boolean

        ' Only Exchange server objects can have the protocolCfgSharedServer child, so any other
        ' object class is rejected before any children are enumerated.
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If

        ' Collects every child entry that Track enumerates, so the Finally block can dispose them
        ' whether or not the query selected them. Only plain values are returned, never one of
        ' these entries, because they are all disposed on exit.
        Dim created As New List(Of DirectoryEntry)
        Try
        Dim protocolSharedContainer = From c In Track(created, CAS.Children)
                                      Where c.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase)
                                      Select c

        Dim sharedContainer As DirectoryEntry = protocolSharedContainer.FirstOrDefault()

        If sharedContainer IsNot Nothing Then

            Dim protocolSharedHTTPContainer = From c As DirectoryEntry In Track(created, sharedContainer.Children)
                                              Where c.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer",
                                                                             StringComparison.OrdinalIgnoreCase)
                                              Select c

            Dim sharedHTTPContainer As DirectoryEntry = protocolSharedHTTPContainer.FirstOrDefault()

            If sharedHTTPContainer IsNot Nothing Then

                Dim RPChttpvdirs = From c As DirectoryEntry In Track(created, sharedHTTPContainer.Children)
                                   Where c.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory",
                                                                  StringComparison.OrdinalIgnoreCase) AndAlso
                                         GetStringProp(c, "msExchMetabasePath", vbCr).ToLower() Like "*w3svc/1/root/rpc"
                                   Select c

                Dim RPChttpvdir = RPChttpvdirs.FirstOrDefault()

                If RPChttpvdir IsNot Nothing Then

                    Return (GetInt32Prop(RPChttpvdir, "msExchRpcHttpFlags") And 1) <> 0

                Else
                    Return False
                End If
            Else
                Return False
            End If

        Else
            Return False
        End If
        Finally
            For Each entry As DirectoryEntry In created
                entry.Dispose()
            Next
        End Try

    End Function

    ''' <summary>
    ''' Turns the children into a list once and records them for disposal. Because of this, the LINQ
    ''' query that follows filters a fixed list instead of enumerating the directory again, which
    ''' would create new entries that nothing tracks.
    ''' </summary>
    Private Shared Function Track(ByVal created As List(Of DirectoryEntry), ByVal children As DirectoryEntries) As List(Of DirectoryEntry)
        Dim items As List(Of DirectoryEntry) = children.Cast(Of DirectoryEntry)().ToList()
        created.AddRange(items)
        Return items
    End Function

    ''' <summary>
    ''' Follows the same chain of child objects as SSLOffloading and returns msExchInternalHostName
    ''' as a Uri. It returns Nothing when any level of the chain is missing.
    ''' </summary>
    Public Shared Function Exchange2013InternalRpcUrl(ByVal CAS As DirectoryEntry) As Uri

        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Return Nothing
        End If

        Dim created As New List(Of DirectoryEntry)
        Try
        Dim protocolSharedContainer = From c In Track(created, CAS.Children)
                                      Where c.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase)
                                      Select c

        Dim sharedContainer As DirectoryEntry = protocolSharedContainer.FirstOrDefault()

        If sharedContainer IsNot Nothing Then

            Dim protocolSharedHTTPContainer = From c As DirectoryEntry In Track(created, sharedContainer.Children)
                                              Where c.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer",
                                                                             StringComparison.OrdinalIgnoreCase)
                                              Select c

            Dim sharedHTTPContainer As DirectoryEntry = protocolSharedHTTPContainer.FirstOrDefault()

            If sharedHTTPContainer IsNot Nothing Then

                Dim RPChttpvdirs = From c As DirectoryEntry In Track(created, sharedHTTPContainer.Children)
                                   Where c.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory",
                                                                  StringComparison.OrdinalIgnoreCase) AndAlso
                                         GetStringProp(c, "msExchMetabasePath", vbCr).ToLower() Like "*w3svc/1/root/rpc"
                                   Select c

                Dim RPChttpvdir = RPChttpvdirs.FirstOrDefault()

                If RPChttpvdir IsNot Nothing Then

                    ' The Uri constructor throws on an empty or relative value. That exception
                    ' reaches the caller after the Finally block has disposed the tracked entries.
                    Return New Uri(GetStringProp(RPChttpvdir, "msExchInternalHostName", vbCr))

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Else
            Return Nothing
        End If
        Finally
            For Each entry As DirectoryEntry In created
                entry.Dispose()
            Next
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest-valued member of IISAuthenticationMode whose bits are all present in
    ''' msExchInternalAuthenticationMethods. If a level of the chain is missing, the function falls
    ''' off the end and returns the enum's zero value.
    ''' </summary>
    Public Shared Function IISHighestSupportedAuthMode(ByVal CAS As DirectoryEntry) As IISAuthenticationMode

        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Return IISAuthenticationMode.Unknown
        End If

        Dim created As New List(Of DirectoryEntry)
        Try
        Dim protocolSharedContainer = From c In Track(created, CAS.Children)
                                      Where c.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase)
                                      Select c

        Dim sharedContainer As DirectoryEntry = protocolSharedContainer.FirstOrDefault()

        If sharedContainer IsNot Nothing Then

            Dim protocolSharedHTTPContainer = From c As DirectoryEntry In Track(created, sharedContainer.Children)
                                              Where c.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer",
                                                                             StringComparison.OrdinalIgnoreCase)
                                              Select c

            Dim sharedHTTPContainer As DirectoryEntry = protocolSharedHTTPContainer.FirstOrDefault()

            If sharedHTTPContainer IsNot Nothing Then

                Dim RPChttpvdirs = From c As DirectoryEntry In Track(created, sharedHTTPContainer.Children)
                                   Where c.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory",
                                                                  StringComparison.OrdinalIgnoreCase) AndAlso
                                         GetStringProp(c, "msExchMetabasePath", vbCr).ToLower() Like "*w3svc/1/root/rpc"
                                   Select c

                Dim RPChttpvdir = RPChttpvdirs.FirstOrDefault()

                If RPChttpvdir IsNot Nothing Then

                    Dim auth As Integer = GetInt32Prop(RPChttpvdir, "msExchInternalAuthenticationMethods")
                    ' Sorting ascending and then reversing puts the largest value first. The first
                    ' match is therefore the highest one: a mask of 6 tested against the values 4,
                    ' 2 and 1 stops at 4. A member whose value is zero matches every mask, so it
                    ' acts as the last fallback.
                    Dim auths = DirectCast(System.Enum.GetValues(GetType(IISAuthenticationMode)), IISAuthenticationMode())
                    Array.Sort(auths)
                    Array.Reverse(auths)
                    For Each au As IISAuthenticationMode In auths
                        If (auth And CInt(au)) = CInt(au) Then
                            Return au
                        End If
                    Next

                End If
            End If

        End If
        Finally
            For Each entry As DirectoryEntry In created
                entry.Dispose()
            Next
        End Try

    End Function

    ''' <summary>
    ''' Returns the raw msExchInternalAuthenticationMethods mask cast to the enum. The result may be
    ''' a combination of flags rather than a single named member. A missing level of the chain
    ''' yields the enum's zero value.
    ''' </summary>
    Public Shared Function IISAuthMode(ByVal CAS As DirectoryEntry) As IISAuthenticationMode

        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Return IISAuthenticationMode.Unknown
        End If

        Dim created As New List(Of DirectoryEntry)
        Try
        Dim protocolSharedContainer = From c In Track(created, CAS.Children)
                                      Where c.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase)
                                      Select c

        Dim sharedContainer As DirectoryEntry = protocolSharedContainer.FirstOrDefault()

        If sharedContainer IsNot Nothing Then

            Dim protocolSharedHTTPContainer = From c As DirectoryEntry In Track(created, sharedContainer.Children)
                                              Where c.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer",
                                                                             StringComparison.OrdinalIgnoreCase)
                                              Select c

            Dim sharedHTTPContainer As DirectoryEntry = protocolSharedHTTPContainer.FirstOrDefault()

            If sharedHTTPContainer IsNot Nothing Then

                Dim RPChttpvdirs = From c As DirectoryEntry In Track(created, sharedHTTPContainer.Children)
                                   Where c.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory",
                                                                  StringComparison.OrdinalIgnoreCase) AndAlso
                                         GetStringProp(c, "msExchMetabasePath", vbCr).ToLower() Like "*w3svc/1/root/rpc"
                                   Select c

                Dim RPChttpvdir = RPChttpvdirs.FirstOrDefault()

                If RPChttpvdir IsNot Nothing Then

                    Return CType(GetInt32Prop(RPChttpvdir, "msExchInternalAuthenticationMethods"), IISAuthenticationMode)

                End If
            End If

        End If
        Finally
            For Each entry As DirectoryEntry In created
                entry.Dispose()
            Next
        End Try

    End Function

#End Region

#Region "Directory entries management"
    ''' <summary>
    ''' Removes the entry from its parent and returns True on success. Argument checking throws
    ''' before the Try block; after that, any directory error is swallowed and returned as False.
    ''' The entry is passed ByRef so the unconditional path can dispose it and set the caller's
    ''' variable to Nothing.
    ''' </summary>
    Public Shared Function DeleteContainer(ByRef DeToBeRemoved As DirectoryEntry, Optional DontDeleteIfHasChildern As Boolean = False) As Boolean
        If DeToBeRemoved Is Nothing Then
            Throw New ArgumentException("DE")
        End If

        Dim Pde As DirectoryEntry = Nothing
        Try

            ' The parent is needed because a DirectoryEntry is deleted through its parent's
            ' Children collection. The Finally block always disposes the parent.
            Pde = DeToBeRemoved.Parent

            If DontDeleteIfHasChildern Then
                Dim ChildsCount As Integer = 0
                ' Enumerating Children creates a new entry for each child, so each one is disposed
                ' as it is counted. A single child is enough to refuse the delete.
                For Each Child As DirectoryEntry In DeToBeRemoved.Children
                    ChildsCount += 1
                    Child.Dispose()
                Next

                If ChildsCount = 0 Then

                    Pde.Children.Remove(DeToBeRemoved)
                    Return True
                Else
                    Return False
                End If


            Else

                Pde.Children.Remove(DeToBeRemoved)
                DeToBeRemoved.Dispose()
                DeToBeRemoved = Nothing

            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Pde IsNot Nothing Then
                Pde.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Finds or creates an object named "cn=" &amp; Name with the given class under RootDE, then
    ''' applies Props. It returns the entry, or Nothing if the first commit fails. An existing
    ''' object is reused rather than treated as an error, and its commit is then a no-op.
    ''' </summary>
    Public Shared Function CreateContainer(ByVal RootDE As DirectoryEntry, ByVal Name As String, Optional Flags As CreateObject_ConfigFlags = CreateObject_ConfigFlags.AllFlags, Optional Props As Hashtable = Nothing, Optional ByRef FailedProps As Hashtable = Nothing, Optional ObjectClass As String = "container") As DirectoryEntry
        Dim ReturnContainer As DirectoryEntry = Nothing
        ' FailedProps is reset before any checks, so a caller reading it afterwards never sees
        ' entries left over from an earlier call.
        FailedProps = New Hashtable
        If RootDE Is Nothing Then
            Throw New ArgumentException("DE")
        End If
        If Name = String.Empty Then
            Throw New ArgumentException("Name")
        End If

        ' VerifyWriteContainer actually creates and deletes a temporary object, so this check
        ' writes to the directory before the real work starts.
        If Not VerifyWriteContainer(RootDE) Then
            Throw New ActiveDirectoryOperationException("You do not have the required permission to create objects in " & RootDE.Path & ".")
        End If

        Dim ContainerDE As DirectoryEntry = Nothing

        Try
            ' Children.Find throws when no match exists, so the exception is the not-found signal
            ' that leads to Add below.
            ContainerDE = RootDE.Children.Find("cn=" & Name, ObjectClass)
        Catch ex As Exception
            ContainerDE = Nothing
        End Try

        If ContainerDE Is Nothing Then
            ContainerDE = RootDE.Children.Add("cn=" & Name, ObjectClass)
        End If

        Try

            ' The object has to exist on the server before SetProp runs. SetProp commits each
            ' property separately, so a failing property does not undo the ones already written.
            ContainerDE.CommitChanges()

            If Props IsNot Nothing Then
                For Each Prop As DictionaryEntry In Props
                    Try
                        SetProp(ContainerDE, Prop.Key, Prop.Value, True)
                    Catch ex3 As Exception
                        FailedProps.Add(Prop.Key, ex3)
                        ' Reloading the cache discards the failed value. Otherwise it would stay
                        ' pending and be sent again with every later property's commit.
                        ContainerDE.RefreshCache()
                    End Try
                Next
            End If

            ReturnContainer = ContainerDE

        Catch Ex2 As Exception
            ContainerDE.Dispose()
            ReturnContainer = Nothing

        End Try

        Return ReturnContainer

    End Function

    ''' <summary>
    ''' Tests write access by creating a GUID-named child and deleting it again. It returns True
    ''' only if both the create and the delete succeed. With Is55 it creates a Remote-Address object
    ''' instead of a storage object, filling uid and Target-Address with fresh GUID-based values
    ''' under a fixed mail domain.
    ''' </summary>
    Public Shared Function VerifyWriteContainer(ByVal De As DirectoryEntry, Optional ByVal Is55 As Boolean = False) As Boolean
        Dim TempContainerName As String = "cn=" & Guid.NewGuid().ToString
        Dim TempContainer As DirectoryEntry = Nothing
        Try
            If Is55 Then
                TempContainer = De.Children.Add(TempContainerName, "Remote-Address")
                TempContainer.Properties("uid").Value = Guid.NewGuid().ToString
                TempContainer.Properties("Target-Address").Value = Guid.NewGuid().ToString.Replace("-", "").Replace("{", "").Replace("}", "") & "@ellerix.com"
            Else
                TempContainer = De.Children.Add(TempContainerName, "storage")
            End If

            TempContainer.CommitChanges()
            De.Children.Remove(TempContainer)
            De.CommitChanges()
            TempContainer.Dispose()
            Return True
        Catch Ex As Exception
            If TempContainer IsNot Nothing Then
                TempContainer.Dispose()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Binds to ContainerPath, with credentials when UserName is not empty, and delegates to the
    ''' DirectoryEntry overload. An empty path and any bind failure both return False.
    ''' </summary>
    Public Shared Function VerifyWriteContainer(ByVal ContainerPath As String, Optional ByVal UserName As String = "", Optional ByVal domain As String = "", Optional ByVal Password As String = "", Optional ByVal Is55 As Boolean = False) As Boolean


        Dim result As Boolean = False

        If ContainerPath = String.Empty Then
            GoTo ReturnBehaviour
        End If

        If Not ContainerPath.StartsWith("LDAP://") Then
            ContainerPath = "LDAP://" & ContainerPath
        End If


        Dim ContainerDE As DirectoryEntry = Nothing
        Dim DeGuid As String = String.Empty

        If UserName <> String.Empty Then
            Try
                ContainerDE = EllerixADHelper.GetAdObject(ContainerPath, domain, UserName, Password, Is55, False, Nothing)
            Catch ex As Exception
                GoTo ReturnBehaviour
            End Try
        Else
            Try
                ContainerDE = New DirectoryEntry(ContainerPath)
                ' A DirectoryEntry binds lazily, so reading NativeGuid forces the bind here, where
                ' its failure is caught, instead of in VerifyWriteContainer.
                DeGuid = ContainerDE.NativeGuid.ToString
            Catch
                GoTo ReturnBehaviour
            End Try
        End If

        If ContainerDE IsNot Nothing Then
            result = VerifyWriteContainer(ContainerDE, Is55)
            ContainerDE.Dispose()
            GoTo ReturnBehaviour
        End If

ReturnBehaviour:
        Return result
    End Function

#End Region

#Region "Logging"
    ''' <summary>
    ''' Writes only when the debug marker file enabled logging and the event log was opened. The
    ''' write goes through the static EventLog.WriteEntry under the DebugSetForAD source; AppLog
    ''' only serves as the gate. A logging failure is ignored so that it never breaks the caller.
    ''' </summary>
    Private Shared Sub WriteAppLog(Message As String, Type As System.Diagnostics.EventLogEntryType, EventID As Integer)
        If DebugSetForAD Then
            If AppLog IsNot Nothing Then
                Try
                    EventLog.WriteEntry("DebugSetForAD", Message, Type, EventID)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

#End Region

#Region "Search results parsing functions"

    ''' <summary>
    ''' Compares only the last objectclass value, which in Active Directory is the most derived
    ''' class. The result therefore has to include objectclass, or the index -1 throws.
    ''' </summary>
    Private Function ObjectBelongsToThisClass(ByVal SR As SearchResult, ByVal objectClassName As String, Optional ByVal IgnoreCase As Boolean = True) As Boolean
        Dim o As String = SR.Properties("objectclass")(SR.Properties("objectclass").Count - 1)
        If IgnoreCase AndAlso o.Equals(objectClassName, StringComparison.CurrentCultureIgnoreCase) Then
            Return True
        ElseIf Not IgnoreCase AndAlso o.Equals(objectClassName) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a scalar for a single value and an Object array for several values. With
    ''' AlwaysReturnAsArray, a single value comes back as a one-element array. For example, three
    ''' values give a copied Object(2) array; a missing or empty property gives Nothing, or a
    ''' zero-length array.
    ''' </summary>
    Public Shared Function GetSRProp(ByVal SR As SearchResult, ByVal PropName As String, Optional AlwaysReturnAsArray As Boolean = False) As Object
        If SR Is Nothing Then
            Throw New ArgumentNullException("SR")
        End If

        If String.IsNullOrEmpty(PropName) Then
            Throw New ArgumentNullException("PropName")
        End If

        Dim Result As Object

        Try
            If Not SR.Properties.Contains(PropName) Then
                If AlwaysReturnAsArray Then

                    Dim arr(-1) As Object

                    Result = arr
                Else

                    Result = Nothing
                End If

            ElseIf SR.Properties(PropName).Count > 1 Then
                Dim tArr(SR.Properties(PropName).Count - 1) As Object

                SR.Properties(PropName).CopyTo(tArr, 0)

                Result = tArr
            ElseIf SR.Properties(PropName).Count = 1 Then
                If AlwaysReturnAsArray Then
                    Dim tArr(0) As Object
                    tArr(0) = SR.Properties(PropName)(0)
                    Result = tArr
                Else
                    Result = SR.Properties(PropName)(0)
                End If
            Else

                If AlwaysReturnAsArray Then

                    Dim arr(-1) As Object

                    Result = arr
                Else

                    Result = Nothing
                End If
            End If
        Catch e As Exception
            ' Read errors are logged under event 405 and then turned into the same empty result as
            ' a missing property.
            If DebugSetForAD Then
                WriteAppLog(e.ToString, EventLogEntryType.Warning, 405)
            End If
            If AlwaysReturnAsArray Then

                Dim arr(-1) As Object

                Result = arr
            Else
                Result = Nothing
            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns False, the value of Nothing for a Boolean, when the property is missing,
    ''' multi-valued or not stored as a Boolean.
    ''' </summary>
    Public Shared Function GetSRBooleanProp(ByVal SR As SearchResult, ByVal PropName As String) As Boolean
        Dim Tmp = GetSRProp(SR, PropName)
        If TypeOf Tmp Is Boolean Then
            Return CBool(Tmp)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A missing property throws NotImplementedException unless ThrowErrorIfPropDoesNotExist is
    ''' False, in which case it returns 0. An Integer is returned as is and a numeric string such as
    ''' "42" is parsed to 42. An unparsable string, a multi-valued property or any other type gives
    ''' 0.
    ''' </summary>
    Public Shared Function GetSRInt32Prop(ByVal SR As SearchResult, ByVal PropName As String, Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Int32
        Dim Result As Integer = 0

        If SR Is Nothing Then
            Throw New ArgumentNullException("SR")
        End If

        If String.IsNullOrEmpty(PropName) Then
            Throw New ArgumentNullException("PropName")
        End If

        If SR.Properties.Contains(PropName) = False Then
            If ThrowErrorIfPropDoesNotExist Then
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            Else
                Result = 0
            End If

        Else
            Dim tmp As Object = GetSRProp(SR, PropName)
            If TypeOf tmp Is Integer Then
                Result = CInt(tmp)
            ElseIf TypeOf tmp Is String Then
                If Int32.TryParse(tmp, Result) Then
                Else
                    Result = 0
                End If
            Else
                Result = 0
            End If

        End If
        Return Result
    End Function

    Public Shared Function GetSRStringProp(ByVal SR As SearchResult, ByVal PropName As String, Optional MultiValueDelimiter As String = ControlChars.Cr) As String

        ' Array mode guarantees a non-Nothing array, so the Length tests below need no null check.
        Dim tmp() As Object = GetSRProp(SR, PropName, True)

        ' Multiple values are joined with MultiValueDelimiter. Each value is appended with a
        ' trailing delimiter, and the final one is removed afterwards, so {"a","b"} with the
        ' default delimiter becomes "a" & vbCr & "b".
        If tmp.Length > 1 AndAlso TypeOf tmp(0) Is String Then
            Dim sb As New StringBuilder
            For Each s As String In tmp
                sb.Append(s).Append(MultiValueDelimiter)
            Next
            sb.Remove(sb.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)
            Return sb.ToString
        ElseIf tmp.Length = 1 AndAlso TypeOf tmp(0) Is String Then
            Return CStr(tmp(0))
        Else
            Return ""
        End If
    End Function

#End Region

#Region "Directory entries manipulation functions"

    ''' <summary>
    ''' Assigns Value to the property and, when asked, commits straight away. It always returns
    ''' True; failures surface as exceptions from the assignment or from CommitChanges.
    ''' </summary>
    Public Shared Function SetProp(ByVal DE As DirectoryEntry, ByVal PropName As String, ByVal Value As Object, ByVal CommmitChanges As Boolean) As Boolean
        If DE Is Nothing Then
            Throw New ArgumentNullException("DE")
        End If

        If String.IsNullOrEmpty(PropName) Then
            Throw New ArgumentNullException("PropName")
        End If

        Try

            If DE.Properties.Contains(PropName) = False Then
                ' Loads just this attribute's current server value into the cache, so the
                ' assignment replaces the stored value rather than starting from an empty cache
                ' entry.
                DE.RefreshCache(New String() {PropName})
            End If

        Catch ex As Exception
            If DebugSetForAD Then
                WriteAppLog(ex.ToString, EventLogEntryType.Warning, 406)
            End If
            ' If the targeted refresh fails, for example on an object not yet committed, a full
            ' refresh is tried, and its failure is ignored.
            Try
                DE.RefreshCache()
            Catch ex3 As Exception

            End Try
        End Try

        DE.Properties(PropName).Value = Value
        If CommmitChanges Then
            DE.CommitChanges()
        End If
        Return True
    End Function

#End Region

#Region "Private variables"
    ''' <summary>
    ''' Set to True only by the shared constructor. It is read by every logging path.
    ''' </summary>
    Private Shared DebugSetForAD As Boolean = False
    ''' <summary>
    ''' Matches one relative name component: an attribute name of one or two letters, "=", then
    ''' characters from space to U+00FF. The negative lookahead stops before a "," that begins the
    ''' next one- or two-letter attribute.
    ''' </summary>
    Private Shared rxDN As New Regex("[a-z]{1,2}=(?:[ -ÿ](?!,[a-z]{1,2}=))*[ -ÿ]", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
    Private Shared AppLog As System.Diagnostics.EventLog
#End Region

#Region "Native methods"
    ''' <summary>
    ''' The Ansi declaration makes the runtime marshal the strings as single-byte text. The integer
    ''' result is the Win32 status code.
    ''' </summary>
    Private Declare Ansi Function DsGetSiteName Lib "netapi32.dll" Alias "DsGetSiteNameA" (ByRef ComputerName As String, ByVal SiteName As StringBuilder) As Integer

    Private Declare Ansi Function NetApiFreeBuffer Lib "netapi32.dll" (<MarshalAs(UnmanagedType.AsAny)> ByVal buffer As Object) As Integer
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Turns debug logging on when a file named mmmdbgad.set exists at the root of the system
    ''' drive. It registers the event source if needed. Exceptions are swallowed, so when creating
    ''' the source fails, AppLog stays Nothing and WriteAppLog writes nothing.
    ''' </summary>
    Shared Sub New()

        Try
            If IO.File.Exists(System.Environment.GetEnvironmentVariable("systemdrive") & "\mmmdbgad.set") Then
                DebugSetForAD = True
                If Not EventLog.SourceExists("DebugSetForAD") Then
                    EventLog.CreateEventSource("DebugSetForAD", "Application")
                End If
                AppLog = New EventLog("Application")
            End If

        Catch
        End Try
    End Sub

#End Region


End Class
