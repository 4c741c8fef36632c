' Adds a group of service operations to the WCF client class: fetching console GUIDs, a readiness
' check, saving, listing and deleting license transfers, and looking up an organization name and
' GUID. Each operation is layered the same way. An interface member passes a request object
' straight to MyBase.Channel. A flattened wrapper copies plain arguments onto a new request object
' and unwraps one result field from the response. Begin/End wrappers do the same for the
' IAsyncResult pattern. The event-based Async methods give ClientBase.InvokeAsync three lazily
' cached delegates, which unpack a positional Object array, box the result and raise the typed
' Completed event, so that array's order is the contract between Async and OnBegin methods.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace WsAzure
    
    Partial Public Class WSMigrationClient
        Inherits System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration)
        Implements StagingMainUI.WsAzure.IWSMigration
        
        ''' <summary>
        ''' Starts GetAllConsolesGUID from a bare SharedKey: it builds the request object, then
        ''' casts Me to IWSMigration so the call reaches the interface Begin member that takes the
        ''' request object rather than this overload. The returned IAsyncResult must later go to
        ''' EndGetAllConsolesGUID exactly once, and callback runs when the channel finishes.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetAllConsolesGUID(ByVal SharedKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetAllConsolesGUIDRequest = New StagingMainUI.WsAzure.GetAllConsolesGUIDRequest()
            inValue.SharedKey = SharedKey
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetAllConsolesGUID(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Implements the interface End under a different public name, as VB allows, so the
        ''' String-returning EndGetAllConsolesGUID below can keep the plain name; this one hands
        ''' back the raw response object. The EditorBrowsable Advanced attribute hides it and
        ''' similar members from default IntelliSense listings.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetAllConsolesGUID(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetAllConsolesGUIDResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetAllConsolesGUID
            Return MyBase.Channel.EndGetAllConsolesGUID(result)
        End Function
        
        ''' <summary>
        ''' Finishes the call begun by BeginGetAllConsolesGUID; a service fault or communication
        ''' failure surfaces here as an exception from the channel's End call, not as a special
        ''' return value.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetAllConsolesGUID(ByVal result As System.IAsyncResult) As String
            ' The interface End returns the whole response object; only its
            ' GetAllConsolesGUIDResult string is passed back to the caller.
            Dim retVal As StagingMainUI.WsAzure.GetAllConsolesGUIDResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetAllConsolesGUID(result)
            Return retVal.GetAllConsolesGUIDResult
        End Function
        
        ''' <summary>
        ''' Adapter for InvokeAsync, which carries arguments only as an Object array: index 0 must
        ''' hold the SharedKey that GetAllConsolesGUIDAsync put there. A non-String element makes
        ''' the CType throw InvalidCastException, while a Nothing element converts to a Nothing
        ''' string.
        ''' </summary>
        Private Function OnBeginGetAllConsolesGUID(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Return Me.BeginGetAllConsolesGUID(SharedKey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' InvokeAsync calls this when the channel completes; the string becomes the single element
        ''' of an Object array, which reaches OnGetAllConsolesGUIDCompleted as e.Results. An
        ''' exception from EndGetAllConsolesGUID is caught by ClientBase and reported through
        ''' e.Error instead of being thrown to the caller.
        ''' </summary>
        Private Function OnEndGetAllConsolesGUID(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As String = Me.EndGetAllConsolesGUID(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Runs through the AsyncOperation that InvokeAsync captured, so when the call started on a
        ''' thread with a synchronization context, such as a UI thread, the event is raised back on
        ''' that thread. The test on the event's backing field, which VB names with an Event suffix,
        ''' skips the cast and the args allocation when no handler is attached.
        ''' </summary>
        Private Sub OnGetAllConsolesGUIDCompleted(ByVal state As Object)
            If (Not (Me.GetAllConsolesGUIDCompletedEvent) Is Nothing) Then
                ' The callback receives its state as Object, so Option Strict requires this
                ' explicit cast back to the InvokeAsyncCompletedEventArgs that InvokeAsync built.
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the
                ' operation-specific args; UserState is whatever the caller passed to
                ' GetAllConsolesGUIDAsync, or Nothing from the one-argument overload.
                RaiseEvent GetAllConsolesGUIDCompleted(Me, New StagingMainUI.WsAzure.GetAllConsolesGUIDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without userState; it forwards Nothing, which leaves handlers no way to tell
        ''' apart overlapping calls that are in flight at the same time.
        ''' </summary>
        Public Overloads Sub GetAllConsolesGUIDAsync(ByVal SharedKey As String)
            Me.GetAllConsolesGUIDAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Each of the three delegates is created on the first call only and kept in an instance
        ''' field for reuse, so later calls allocate just the argument array. The array passed to
        ''' InvokeAsync is read back by index in OnBeginGetAllConsolesGUID; here it has one element,
        ''' SharedKey at index 0.
        ''' </summary>
        Public Overloads Sub GetAllConsolesGUIDAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.onBeginGetAllConsolesGUIDDelegate Is Nothing) Then
                Me.onBeginGetAllConsolesGUIDDelegate = AddressOf Me.OnBeginGetAllConsolesGUID
            End If
            If (Me.onEndGetAllConsolesGUIDDelegate Is Nothing) Then
                Me.onEndGetAllConsolesGUIDDelegate = AddressOf Me.OnEndGetAllConsolesGUID
            End If
            If (Me.onGetAllConsolesGUIDCompletedDelegate Is Nothing) Then
                Me.onGetAllConsolesGUIDCompletedDelegate = AddressOf Me.OnGetAllConsolesGUIDCompleted
            End If
            ' Returns at once; the result arrives only through the GetAllConsolesGUIDCompleted
            ' event, so a handler should be attached before this call.
            MyBase.InvokeAsync(Me.onBeginGetAllConsolesGUIDDelegate, New Object() {SharedKey}, Me.onEndGetAllConsolesGUIDDelegate, Me.onGetAllConsolesGUIDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the request object to the channel for the synchronous readiness check; the
        ''' String overload below builds that request for ordinary callers.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_ServiceReady(ByVal request As StagingMainUI.WsAzure.ServiceReadyRequest) As StagingMainUI.WsAzure.ServiceReadyResponse Implements StagingMainUI.WsAzure.IWSMigration.ServiceReady
            Return MyBase.Channel.ServiceReady(request)
        End Function
        
        ''' <summary>
        ''' Blocks until the service replies and returns ServiceReadyResult. The interface member is
        ''' exposed here under another name, so the CType(Me, IWSMigration) cast is what routes the
        ''' call to it; without the cast, Me.ServiceReady(inValue) would find only this String
        ''' overload and fail to compile under Option Strict.
        ''' </summary>
        Public Function ServiceReady(ByVal SharedKey As String) As Boolean
            Dim inValue As StagingMainUI.WsAzure.ServiceReadyRequest = New StagingMainUI.WsAzure.ServiceReadyRequest()
            inValue.SharedKey = SharedKey
            Dim retVal As StagingMainUI.WsAzure.ServiceReadyResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).ServiceReady(inValue)
            ' A failed call throws from the channel before this line is reached, so a False result
            ' here is the value the service actually returned.
            Return retVal.ServiceReadyResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_BeginServiceReady(ByVal request As StagingMainUI.WsAzure.ServiceReadyRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginServiceReady
            Return MyBase.Channel.BeginServiceReady(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Builds the ServiceReadyRequest from SharedKey and starts the call through the interface
        ''' Begin member; pair the returned IAsyncResult with exactly one EndServiceReady call to
        ''' collect the Boolean or the exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginServiceReady(ByVal SharedKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.ServiceReadyRequest = New StagingMainUI.WsAzure.ServiceReadyRequest()
            inValue.SharedKey = SharedKey
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginServiceReady(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Passes the IAsyncResult back to the channel, which owns the pending call and returns the
        ''' full response object.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndServiceReady(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.ServiceReadyResponse Implements StagingMainUI.WsAzure.IWSMigration.EndServiceReady
            Return MyBase.Channel.EndServiceReady(result)
        End Function
        
        ''' <summary>
        ''' Unwraps ServiceReadyResult from the response; calling this before the operation has
        ''' completed blocks until it does, following the usual IAsyncResult End semantics.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndServiceReady(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.ServiceReadyResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndServiceReady(result)
            Return retVal.ServiceReadyResult
        End Function
        
        ''' <summary>
        ''' Reads SharedKey from index 0 of the array ServiceReadyAsync built and starts the call
        ''' through BeginServiceReady. It passes InvokeAsync's own callback and state so ClientBase
        ''' can track completion.
        ''' </summary>
        Private Function OnBeginServiceReady(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Return Me.BeginServiceReady(SharedKey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Boolean is boxed into a one-element Object array; for a True reply, e.Results(0) in
        ''' OnServiceReadyCompleted holds a boxed True.
        ''' </summary>
        Private Function OnEndServiceReady(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndServiceReady(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises ServiceReadyCompleted only when a handler is attached. Handlers should check
        ''' e.Error and e.Cancelled before reading the result, since a failed call carries an error
        ''' in place of a value.
        ''' </summary>
        Private Sub OnServiceReadyCompleted(ByVal state As Object)
            If (Not (Me.ServiceReadyCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent ServiceReadyCompleted(Me, New StagingMainUI.WsAzure.ServiceReadyCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub ServiceReadyAsync(ByVal SharedKey As String)
            Me.ServiceReadyAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same delegate caching as the other Async methods; the argument array holds only
        ''' SharedKey at index 0, which is where OnBeginServiceReady looks for it.
        ''' </summary>
        Public Overloads Sub ServiceReadyAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.onBeginServiceReadyDelegate Is Nothing) Then
                Me.onBeginServiceReadyDelegate = AddressOf Me.OnBeginServiceReady
            End If
            If (Me.onEndServiceReadyDelegate Is Nothing) Then
                Me.onEndServiceReadyDelegate = AddressOf Me.OnEndServiceReady
            End If
            If (Me.onServiceReadyCompletedDelegate Is Nothing) Then
                Me.onServiceReadyCompletedDelegate = AddressOf Me.OnServiceReadyCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginServiceReadyDelegate, New Object() {SharedKey}, Me.onEndServiceReadyDelegate, Me.onServiceReadyCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface form of the license-transfer save: the caller supplies a filled
        ''' DoSaveLicenseTransferRequest and gets the raw response back. It shares its public name
        ''' with the seven-string overload below, and the parameter types pick between them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DoSaveLicenseTransfer(ByVal request As StagingMainUI.WsAzure.DoSaveLicenseTransferRequest) As StagingMainUI.WsAzure.DoSaveLicenseTransferResponse Implements StagingMainUI.WsAzure.IWSMigration.DoSaveLicenseTransfer
            Return MyBase.Channel.DoSaveLicenseTransfer(request)
        End Function
        
        ''' <summary>
        ''' Copies seven strings onto the request and returns DoSaveLicenseTransferResult. Every
        ''' parameter is a String, so swapping two arguments at a call site still compiles and
        ''' silently sends, for example, the description in the password field. This method does no
        ''' checks, so empty or Nothing values go out exactly as passed.
        ''' </summary>
        Public Function DoSaveLicenseTransfer(ByVal SharedKey As String, ByVal MacID As String, ByVal Description As String, ByVal password As String, ByVal data As String, ByVal emailaddress As String, ByVal HostName As String) As Boolean
            Dim inValue As StagingMainUI.WsAzure.DoSaveLicenseTransferRequest = New StagingMainUI.WsAzure.DoSaveLicenseTransferRequest()
            inValue.SharedKey = SharedKey
            inValue.MacID = MacID
            inValue.Description = Description
            inValue.password = password
            inValue.data = data
            inValue.emailaddress = emailaddress
            inValue.HostName = HostName
            Dim retVal As StagingMainUI.WsAzure.DoSaveLicenseTransferResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).DoSaveLicenseTransfer(inValue)
            Return retVal.DoSaveLicenseTransferResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDoSaveLicenseTransfer(ByVal request As StagingMainUI.WsAzure.DoSaveLicenseTransferRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginDoSaveLicenseTransfer
            Return MyBase.Channel.BeginDoSaveLicenseTransfer(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Asynchronous start for the seven-string form. Its field copies mirror the synchronous
        ''' overload, so a new request field has to be added here, there, and in the argument array
        ''' of DoSaveLicenseTransferAsync.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDoSaveLicenseTransfer(ByVal SharedKey As String, ByVal MacID As String, ByVal Description As String, ByVal password As String, ByVal data As String, ByVal emailaddress As String, ByVal HostName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.DoSaveLicenseTransferRequest = New StagingMainUI.WsAzure.DoSaveLicenseTransferRequest()
            inValue.SharedKey = SharedKey
            inValue.MacID = MacID
            inValue.Description = Description
            inValue.password = password
            inValue.data = data
            inValue.emailaddress = emailaddress
            inValue.HostName = HostName
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginDoSaveLicenseTransfer(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the raw DoSaveLicenseTransferResponse from the channel for the IAsyncResult that
        ''' BeginDoSaveLicenseTransfer produced.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndDoSaveLicenseTransfer(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DoSaveLicenseTransferResponse Implements StagingMainUI.WsAzure.IWSMigration.EndDoSaveLicenseTransfer
            Return MyBase.Channel.EndDoSaveLicenseTransfer(result)
        End Function
        
        ''' <summary>
        ''' Unwraps DoSaveLicenseTransferResult from the finished call; pass it the IAsyncResult
        ''' returned by BeginDoSaveLicenseTransfer.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndDoSaveLicenseTransfer(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.DoSaveLicenseTransferResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndDoSaveLicenseTransfer(result)
            Return retVal.DoSaveLicenseTransferResult
        End Function
        
        ''' <summary>
        ''' Unpacks the seven-element array by position, in the order DoSaveLicenseTransferAsync
        ''' wrote it: 0 SharedKey, 1 MacID, 2 Description, 3 password, 4 data, 5 emailaddress, 6
        ''' HostName. An array shorter than seven throws IndexOutOfRangeException at the first
        ''' missing index.
        ''' </summary>
        Private Function OnBeginDoSaveLicenseTransfer(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim MacID As String = CType(inValues(1),String)
            Dim Description As String = CType(inValues(2),String)
            Dim password As String = CType(inValues(3),String)
            Dim data As String = CType(inValues(4),String)
            Dim emailaddress As String = CType(inValues(5),String)
            Dim HostName As String = CType(inValues(6),String)
            Return Me.BeginDoSaveLicenseTransfer(SharedKey, MacID, Description, password, data, emailaddress, HostName, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Boxes the Boolean result into the one-element Object array that InvokeAsync expects back
        ''' from the end delegate.
        ''' </summary>
        Private Function OnEndDoSaveLicenseTransfer(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndDoSaveLicenseTransfer(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Same completion pattern as the other operations; DoSaveLicenseTransferCompletedEventArgs
        ''' receives the one-element Results array holding the boxed Boolean, together with the
        ''' error, cancel flag and user state.
        ''' </summary>
        Private Sub OnDoSaveLicenseTransferCompleted(ByVal state As Object)
            If (Not (Me.DoSaveLicenseTransferCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent DoSaveLicenseTransferCompleted(Me, New StagingMainUI.WsAzure.DoSaveLicenseTransferCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub DoSaveLicenseTransferAsync(ByVal SharedKey As String, ByVal MacID As String, ByVal Description As String, ByVal password As String, ByVal data As String, ByVal emailaddress As String, ByVal HostName As String)
            Me.DoSaveLicenseTransferAsync(SharedKey, MacID, Description, password, data, emailaddress, HostName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the seven-element argument array in the exact order OnBeginDoSaveLicenseTransfer
        ''' reads it. Changing one side without the other puts values in the wrong fields with no
        ''' compile error, since every element is typed Object and every value is a String.
        ''' </summary>
        Public Overloads Sub DoSaveLicenseTransferAsync(ByVal SharedKey As String, ByVal MacID As String, ByVal Description As String, ByVal password As String, ByVal data As String, ByVal emailaddress As String, ByVal HostName As String, ByVal userState As Object)
            If (Me.onBeginDoSaveLicenseTransferDelegate Is Nothing) Then
                Me.onBeginDoSaveLicenseTransferDelegate = AddressOf Me.OnBeginDoSaveLicenseTransfer
            End If
            If (Me.onEndDoSaveLicenseTransferDelegate Is Nothing) Then
                Me.onEndDoSaveLicenseTransferDelegate = AddressOf Me.OnEndDoSaveLicenseTransfer
            End If
            If (Me.onDoSaveLicenseTransferCompletedDelegate Is Nothing) Then
                Me.onDoSaveLicenseTransferCompletedDelegate = AddressOf Me.OnDoSaveLicenseTransferCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginDoSaveLicenseTransferDelegate, New Object() {SharedKey, MacID, Description, password, data, emailaddress, HostName}, Me.onEndDoSaveLicenseTransferDelegate, Me.onDoSaveLicenseTransferCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface form of the pending-license query; the caller's request object goes to the
        ''' channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CheckForPendingLicenseRequest(ByVal request As StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest) As StagingMainUI.WsAzure.CheckForPendingLicenseRequestResponse Implements StagingMainUI.WsAzure.IWSMigration.CheckForPendingLicenseRequest
            Return MyBase.Channel.CheckForPendingLicenseRequest(request)
        End Function
        
        ''' <summary>
        ''' Sends SharedKey, EmailAddress and UserPassword and returns the LicenseTransfer array
        ''' from the response exactly as received. This wrapper adds no Nothing or empty-array
        ''' handling of its own.
        ''' </summary>
        Public Function CheckForPendingLicenseRequest(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String) As StagingMainUI.WsAzure.LicenseTransfer()
            Dim inValue As StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest = New StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest()
            inValue.SharedKey = SharedKey
            inValue.EmailAddress = EmailAddress
            inValue.UserPassword = UserPassword
            Dim retVal As StagingMainUI.WsAzure.CheckForPendingLicenseRequestResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).CheckForPendingLicenseRequest(inValue)
            Return retVal.CheckForPendingLicenseRequestResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginCheckForPendingLicenseRequest(ByVal request As StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginCheckForPendingLicenseRequest
            Return MyBase.Channel.BeginCheckForPendingLicenseRequest(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of the same query; the three fields are copied in the same order as
        ''' in the synchronous wrapper.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginCheckForPendingLicenseRequest(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest = New StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest()
            inValue.SharedKey = SharedKey
            inValue.EmailAddress = EmailAddress
            inValue.UserPassword = UserPassword
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginCheckForPendingLicenseRequest(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndCheckForPendingLicenseRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.CheckForPendingLicenseRequestResponse Implements StagingMainUI.WsAzure.IWSMigration.EndCheckForPendingLicenseRequest
            Return MyBase.Channel.EndCheckForPendingLicenseRequest(result)
        End Function
        
        ''' <summary>
        ''' Returns the array from the finished call. Its elements are LicenseTransfer, the same
        ''' type DeleteLicenseRequest accepts, so an entry can be passed straight to it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndCheckForPendingLicenseRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.LicenseTransfer()
            Dim retVal As StagingMainUI.WsAzure.CheckForPendingLicenseRequestResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndCheckForPendingLicenseRequest(result)
            Return retVal.CheckForPendingLicenseRequestResult
        End Function
        
        ''' <summary>
        ''' Indexes 0, 1 and 2 match the array built by CheckForPendingLicenseRequestAsync:
        ''' SharedKey, EmailAddress, UserPassword.
        ''' </summary>
        Private Function OnBeginCheckForPendingLicenseRequest(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim EmailAddress As String = CType(inValues(1),String)
            Dim UserPassword As String = CType(inValues(2),String)
            Return Me.BeginCheckForPendingLicenseRequest(SharedKey, EmailAddress, UserPassword, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The whole LicenseTransfer array becomes a single element, not one element per transfer.
        ''' For three pending transfers, the returned Object array has length 1 and its element 0 is
        ''' the three-item array.
        ''' </summary>
        Private Function OnEndCheckForPendingLicenseRequest(ByVal result As System.IAsyncResult) As Object()
            Dim retVal() As StagingMainUI.WsAzure.LicenseTransfer = Me.EndCheckForPendingLicenseRequest(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises CheckForPendingLicenseRequestCompleted only when a handler is attached, passing
        ''' along the one-element Results array described above.
        ''' </summary>
        Private Sub OnCheckForPendingLicenseRequestCompleted(ByVal state As Object)
            If (Not (Me.CheckForPendingLicenseRequestCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent CheckForPendingLicenseRequestCompleted(Me, New StagingMainUI.WsAzure.CheckForPendingLicenseRequestCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub CheckForPendingLicenseRequestAsync(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String)
            Me.CheckForPendingLicenseRequestAsync(SharedKey, EmailAddress, UserPassword, Nothing)
        End Sub
        
        ''' <summary>
        ''' Three-element argument array in the order OnBeginCheckForPendingLicenseRequest expects;
        ''' the delegates cached on the first call are reused by every later one.
        ''' </summary>
        Public Overloads Sub CheckForPendingLicenseRequestAsync(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String, ByVal userState As Object)
            If (Me.onBeginCheckForPendingLicenseRequestDelegate Is Nothing) Then
                Me.onBeginCheckForPendingLicenseRequestDelegate = AddressOf Me.OnBeginCheckForPendingLicenseRequest
            End If
            If (Me.onEndCheckForPendingLicenseRequestDelegate Is Nothing) Then
                Me.onEndCheckForPendingLicenseRequestDelegate = AddressOf Me.OnEndCheckForPendingLicenseRequest
            End If
            If (Me.onCheckForPendingLicenseRequestCompletedDelegate Is Nothing) Then
                Me.onCheckForPendingLicenseRequestCompletedDelegate = AddressOf Me.OnCheckForPendingLicenseRequestCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginCheckForPendingLicenseRequestDelegate, New Object() {SharedKey, EmailAddress, UserPassword}, Me.onEndCheckForPendingLicenseRequestDelegate, Me.onCheckForPendingLicenseRequestCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface form of the delete; the request object goes to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DeleteLicenseRequest(ByVal request As StagingMainUI.WsAzure.DeleteLicenseRequestRequest) As StagingMainUI.WsAzure.DeleteLicenseRequestResponse Implements StagingMainUI.WsAzure.IWSMigration.DeleteLicenseRequest
            Return MyBase.Channel.DeleteLicenseRequest(request)
        End Function
        
        ''' <summary>
        ''' Sends SharedKey together with the given LicenseTransfer and returns
        ''' DeleteLicenseRequestResult. Li is placed on the request as passed, with no check for
        ''' Nothing.
        ''' </summary>
        Public Function DeleteLicenseRequest(ByVal SharedKey As String, ByVal Li As StagingMainUI.WsAzure.LicenseTransfer) As Boolean
            Dim inValue As StagingMainUI.WsAzure.DeleteLicenseRequestRequest = New StagingMainUI.WsAzure.DeleteLicenseRequestRequest()
            inValue.SharedKey = SharedKey
            inValue.Li = Li
            Dim retVal As StagingMainUI.WsAzure.DeleteLicenseRequestResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).DeleteLicenseRequest(inValue)
            Return retVal.DeleteLicenseRequestResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDeleteLicenseRequest(ByVal request As StagingMainUI.WsAzure.DeleteLicenseRequestRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginDeleteLicenseRequest
            Return MyBase.Channel.BeginDeleteLicenseRequest(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of the delete; the LicenseTransfer travels inside the request built
        ''' here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDeleteLicenseRequest(ByVal SharedKey As String, ByVal Li As StagingMainUI.WsAzure.LicenseTransfer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.DeleteLicenseRequestRequest = New StagingMainUI.WsAzure.DeleteLicenseRequestRequest()
            inValue.SharedKey = SharedKey
            inValue.Li = Li
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginDeleteLicenseRequest(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndDeleteLicenseRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DeleteLicenseRequestResponse Implements StagingMainUI.WsAzure.IWSMigration.EndDeleteLicenseRequest
            Return MyBase.Channel.EndDeleteLicenseRequest(result)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndDeleteLicenseRequest(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.DeleteLicenseRequestResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndDeleteLicenseRequest(result)
            Return retVal.DeleteLicenseRequestResult
        End Function
        
        ''' <summary>
        ''' Index 1 holds an object rather than a string, so the CType to LicenseTransfer throws
        ''' InvalidCastException if anything else was placed there; Nothing passes through as
        ''' Nothing.
        ''' </summary>
        Private Function OnBeginDeleteLicenseRequest(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Li As StagingMainUI.WsAzure.LicenseTransfer = CType(inValues(1),StagingMainUI.WsAzure.LicenseTransfer)
            Return Me.BeginDeleteLicenseRequest(SharedKey, Li, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Boxes the Boolean delete result into the one-element array InvokeAsync hands to the
        ''' completion callback.
        ''' </summary>
        Private Function OnEndDeleteLicenseRequest(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndDeleteLicenseRequest(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises DeleteLicenseRequestCompleted only when a handler is attached, copying results,
        ''' error, cancel flag and user state into the typed args.
        ''' </summary>
        Private Sub OnDeleteLicenseRequestCompleted(ByVal state As Object)
            If (Not (Me.DeleteLicenseRequestCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent DeleteLicenseRequestCompleted(Me, New StagingMainUI.WsAzure.DeleteLicenseRequestCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub DeleteLicenseRequestAsync(ByVal SharedKey As String, ByVal Li As StagingMainUI.WsAzure.LicenseTransfer)
            Me.DeleteLicenseRequestAsync(SharedKey, Li, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array mixes a String and a LicenseTransfer; OnBeginDeleteLicenseRequest
        ''' reads them back from indexes 0 and 1 respectively.
        ''' </summary>
        Public Overloads Sub DeleteLicenseRequestAsync(ByVal SharedKey As String, ByVal Li As StagingMainUI.WsAzure.LicenseTransfer, ByVal userState As Object)
            If (Me.onBeginDeleteLicenseRequestDelegate Is Nothing) Then
                Me.onBeginDeleteLicenseRequestDelegate = AddressOf Me.OnBeginDeleteLicenseRequest
            End If
            If (Me.onEndDeleteLicenseRequestDelegate Is Nothing) Then
                Me.onEndDeleteLicenseRequestDelegate = AddressOf Me.OnEndDeleteLicenseRequest
            End If
            If (Me.onDeleteLicenseRequestCompletedDelegate Is Nothing) Then
                Me.onDeleteLicenseRequestCompletedDelegate = AddressOf Me.OnDeleteLicenseRequestCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginDeleteLicenseRequestDelegate, New Object() {SharedKey, Li}, Me.onEndDeleteLicenseRequestDelegate, Me.onDeleteLicenseRequestCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface form of the organization-name lookup; the request object goes to the channel
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetOffice365OrgName(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgNameRequest) As StagingMainUI.WsAzure.GetOffice365OrgNameResponse Implements StagingMainUI.WsAzure.IWSMigration.GetOffice365OrgName
            Return MyBase.Channel.GetOffice365OrgName(request)
        End Function
        
        ''' <summary>
        ''' Sends sharedKey, UserName and Password and returns GetOffice365OrgNameResult. The
        ''' request property is written sharedKey here and SharedKey elsewhere; VB is
        ''' case-insensitive, so the spelling alone changes nothing.
        ''' </summary>
        Public Function GetOffice365OrgName(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String) As String
            Dim inValue As StagingMainUI.WsAzure.GetOffice365OrgNameRequest = New StagingMainUI.WsAzure.GetOffice365OrgNameRequest()
            inValue.sharedKey = sharedKey
            inValue.UserName = UserName
            inValue.Password = Password
            Dim retVal As StagingMainUI.WsAzure.GetOffice365OrgNameResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetOffice365OrgName(inValue)
            Return retVal.GetOffice365OrgNameResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOffice365OrgName(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgNameRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetOffice365OrgName
            Return MyBase.Channel.BeginGetOffice365OrgName(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of the name lookup, copying the same three fields as the synchronous
        ''' wrapper.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOffice365OrgName(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetOffice365OrgNameRequest = New StagingMainUI.WsAzure.GetOffice365OrgNameRequest()
            inValue.sharedKey = sharedKey
            inValue.UserName = UserName
            inValue.Password = Password
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetOffice365OrgName(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetOffice365OrgName(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetOffice365OrgNameResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetOffice365OrgName
            Return MyBase.Channel.EndGetOffice365OrgName(result)
        End Function
        
        ''' <summary>
        ''' Unwraps the organization name string from the completed call; failures surface as
        ''' exceptions from the channel's End call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOffice365OrgName(ByVal result As System.IAsyncResult) As String
            Dim retVal As StagingMainUI.WsAzure.GetOffice365OrgNameResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetOffice365OrgName(result)
            Return retVal.GetOffice365OrgNameResult
        End Function
        
        ''' <summary>
        ''' Indexes 0 to 2 match the array built by GetOffice365OrgNameAsync: sharedKey, UserName,
        ''' Password.
        ''' </summary>
        Private Function OnBeginGetOffice365OrgName(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sharedKey As String = CType(inValues(0),String)
            Dim UserName As String = CType(inValues(1),String)
            Dim Password As String = CType(inValues(2),String)
            Return Me.BeginGetOffice365OrgName(sharedKey, UserName, Password, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the returned string, which may be Nothing, as the single element of the Object
        ''' array that InvokeAsync expects.
        ''' </summary>
        Private Function OnEndGetOffice365OrgName(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As String = Me.EndGetOffice365OrgName(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetOffice365OrgNameCompleted only when a handler is attached, with the
        ''' one-element Results array, error, cancel flag and user state.
        ''' </summary>
        Private Sub OnGetOffice365OrgNameCompleted(ByVal state As Object)
            If (Not (Me.GetOffice365OrgNameCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetOffice365OrgNameCompleted(Me, New StagingMainUI.WsAzure.GetOffice365OrgNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetOffice365OrgNameAsync(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String)
            Me.GetOffice365OrgNameAsync(sharedKey, UserName, Password, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate caching and positional argument array as the other Async methods; the
        ''' element order must stay aligned with OnBeginGetOffice365OrgName.
        ''' </summary>
        Public Overloads Sub GetOffice365OrgNameAsync(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String, ByVal userState As Object)
            If (Me.onBeginGetOffice365OrgNameDelegate Is Nothing) Then
                Me.onBeginGetOffice365OrgNameDelegate = AddressOf Me.OnBeginGetOffice365OrgName
            End If
            If (Me.onEndGetOffice365OrgNameDelegate Is Nothing) Then
                Me.onEndGetOffice365OrgNameDelegate = AddressOf Me.OnEndGetOffice365OrgName
            End If
            If (Me.onGetOffice365OrgNameCompletedDelegate Is Nothing) Then
                Me.onGetOffice365OrgNameCompletedDelegate = AddressOf Me.OnGetOffice365OrgNameCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetOffice365OrgNameDelegate, New Object() {sharedKey, UserName, Password}, Me.onEndGetOffice365OrgNameDelegate, Me.onGetOffice365OrgNameCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface form of the organization GUID lookup; the request object goes to the channel
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetOffice365OrgGuid(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgGuidRequest) As StagingMainUI.WsAzure.GetOffice365OrgGuidResponse Implements StagingMainUI.WsAzure.IWSMigration.GetOffice365OrgGuid
            Return MyBase.Channel.GetOffice365OrgGuid(request)
        End Function
        
        ''' <summary>
        ''' Synchronous GUID lookup with the same three inputs as GetOffice365OrgName. The result
        ''' comes back as a String, so callers that need a System.Guid have to parse it and handle a
        ''' value that does not parse.
        ''' </summary>
        Public Function GetOffice365OrgGuid(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String) As String
            Dim inValue As StagingMainUI.WsAzure.GetOffice365OrgGuidRequest = New StagingMainUI.WsAzure.GetOffice365OrgGuidRequest()
            inValue.sharedKey = sharedKey
            inValue.UserName = UserName
            inValue.Password = Password
            Dim retVal As StagingMainUI.WsAzure.GetOffice365OrgGuidResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetOffice365OrgGuid(inValue)
            Return retVal.GetOffice365OrgGuidResult
        End Function
        
    End Class
    
End Namespace
