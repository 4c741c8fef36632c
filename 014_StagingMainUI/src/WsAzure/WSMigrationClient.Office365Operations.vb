' Client-side calls for five service operations: two take a shared key, user name and password and
' return tenant data, and three save, fetch or delete entries in an LDAP365 instance request
' queue. Each operation is built in layers. Members that implement IWSMigration forward a wrapped
' request message to MyBase.Channel, and convenience overloads pack plain arguments into that
' message, call through the interface and unwrap the result field. Event-based Async methods run
' the same call through ClientBase.InvokeAsync using three lazily cached delegates. The order in
' which each Async method fills its argument array must match the indices its OnBegin method reads
' back.
Namespace WsAzure
    
    Partial Public Class WSMigrationClient
        Inherits System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration)
        Implements StagingMainUI.WsAzure.IWSMigration
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOffice365OrgGuid(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgGuidRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetOffice365OrgGuid
            ' The contract-level Begin forwards the already built request message unchanged to the
            ' channel. The IAsyncResult it returns must later be given to the matching End on this
            ' same client.
            Return MyBase.Channel.BeginGetOffice365OrgGuid(request, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOffice365OrgGuid(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' A fresh request message is built for every call, so concurrent Begin calls never
            ' share or overwrite each other's argument fields.
            Dim inValue As StagingMainUI.WsAzure.GetOffice365OrgGuidRequest = New StagingMainUI.WsAzure.GetOffice365OrgGuidRequest()
            inValue.sharedKey = sharedKey
            inValue.UserName = UserName
            inValue.Password = Password
            ' Calling through the interface cast dispatches to the member that Implements
            ' IWSMigration.BeginGetOffice365OrgGuid, which is the overload above that takes the
            ' request message. That member then forwards to the channel.
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetOffice365OrgGuid(inValue, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetOffice365OrgGuid(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetOffice365OrgGuidResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetOffice365OrgGuid
            ' This member is named with a WsAzure_IWSMigration_ prefix so it does not clash with
            ' the public EndGetOffice365OrgGuid below. That method has the same parameter list and
            ' differs only in return type, which Visual Basic cannot overload on.
            Return MyBase.Channel.EndGetOffice365OrgGuid(result)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOffice365OrgGuid(ByVal result As System.IAsyncResult) As String
            ' The cast reaches the prefixed contract member above, because a plain call to
            ' EndGetOffice365OrgGuid on Me would resolve back to this method and recurse.
            Dim retVal As StagingMainUI.WsAzure.GetOffice365OrgGuidResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetOffice365OrgGuid(result)
            ' Only the single result string is handed to the caller, and the rest of the response
            ' message is dropped.
            Return retVal.GetOffice365OrgGuidResult
        End Function
        
        ''' <summary>
        ''' InvokeAsync calls this with the array built in GetOffice365OrgGuidAsync, where index 0
        ''' is the shared key, 1 the user name and 2 the password. Changing that order in one place
        ''' without the other would silently swap credentials.
        ''' </summary>
        Private Function OnBeginGetOffice365OrgGuid(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sharedKey As String = CType(inValues(0),String)
            Dim UserName As String = CType(inValues(1),String)
            Dim Password As String = CType(inValues(2),String)
            Return Me.BeginGetOffice365OrgGuid(sharedKey, UserName, Password, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' InvokeAsync calls this when the channel completes. Any exception thrown by
        ''' EndGetOffice365OrgGuid is caught by InvokeAsync and surfaces to subscribers as e.Error,
        ''' not to the original caller.
        ''' </summary>
        Private Function OnEndGetOffice365OrgGuid(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As String = Me.EndGetOffice365OrgGuid(result)
            ' The result is wrapped in a one-element array because InvokeAsync carries results as
            ' Object(). That array reaches the completed event args as e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' InvokeAsync posts this to the synchronization context captured when the Async call
        ''' started. For a call made from the UI thread, handlers therefore run on that thread.
        ''' </summary>
        Private Sub OnGetOffice365OrgGuidCompleted(ByVal state As Object)
            ' GetOffice365OrgGuidCompletedEvent is the hidden backing field Visual Basic generates
            ' for the event. When nobody has subscribed, no event args are built at all.
            If (Not (Me.GetOffice365OrgGuidCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' Results, the error, the cancelled flag and the caller's userState are copied as
                ' they are into the operation-specific args type.
                RaiseEvent GetOffice365OrgGuidCompleted(Me, New GetOffice365OrgGuidCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOffice365OrgGuidAsync(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String)
            ' Delegates to the full overload with no userState, so a handler sees e.UserState as
            ' Nothing.
            Me.GetOffice365OrgGuidAsync(sharedKey, UserName, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOffice365OrgGuidAsync(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String, ByVal userState As Object)
            ' Each of the three delegates is created only on the first call and then reused for
            ' every later call on this client instance.
            If (Me.onBeginGetOffice365OrgGuidDelegate Is Nothing) Then
                Me.onBeginGetOffice365OrgGuidDelegate = AddressOf Me.OnBeginGetOffice365OrgGuid
            End If
            If (Me.onEndGetOffice365OrgGuidDelegate Is Nothing) Then
                Me.onEndGetOffice365OrgGuidDelegate = AddressOf Me.OnEndGetOffice365OrgGuid
            End If
            ' The completion delegate is cached in the same lazy way as the begin and end
            ' delegates above it.
            If (Me.onGetOffice365OrgGuidCompletedDelegate Is Nothing) Then
                Me.onGetOffice365OrgGuidCompletedDelegate = AddressOf Me.OnGetOffice365OrgGuidCompleted
            End If
            ' The argument array is packed as sharedKey, UserName, Password, which is the order
            ' OnBeginGetOffice365OrgGuid reads back. userState travels with the call and comes
            ' back as e.UserState.
            MyBase.InvokeAsync(Me.onBeginGetOffice365OrgGuidDelegate, New Object() {sharedKey, UserName, Password}, Me.onEndGetOffice365OrgGuidDelegate, Me.onGetOffice365OrgGuidCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetOffice365OrgDetails(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest) As StagingMainUI.WsAzure.GetOffice365OrgDetailsResponse Implements StagingMainUI.WsAzure.IWSMigration.GetOffice365OrgDetails
            ' Synchronous contract member: it blocks until the channel returns the full response
            ' message.
            Return MyBase.Channel.GetOffice365OrgDetails(request)
        End Function
        
        '''<remarks/>
        Public Function GetOffice365OrgDetails(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String) As StagingMainUI.WsAzure.Office365OrgInfo
            ' Synchronous convenience overload that builds the request from three plain strings
            ' and returns only the Office365OrgInfo payload.
            Dim inValue As StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest = New StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest()
            inValue.sharedKey = sharedKey
            inValue.UserName = UserName
            inValue.Password = Password
            ' The interface cast routes this to the overload above that takes the request message.
            ' Because that overload has the same name, the cast also makes the choice of overload
            ' explicit.
            Dim retVal As StagingMainUI.WsAzure.GetOffice365OrgDetailsResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetOffice365OrgDetails(inValue)
            Return retVal.GetOffice365OrgDetailsResult
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOffice365OrgDetails(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetOffice365OrgDetails
            ' The asynchronous contract member for the details call passes the message, callback
            ' and state straight to the channel.
            Return MyBase.Channel.BeginGetOffice365OrgDetails(request, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOffice365OrgDetails(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This mirrors the synchronous details overload: the same three fields are copied into
            ' a new request message before the asynchronous send.
            Dim inValue As StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest = New StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest()
            inValue.sharedKey = sharedKey
            inValue.UserName = UserName
            inValue.Password = Password
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetOffice365OrgDetails(inValue, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetOffice365OrgDetails(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetOffice365OrgDetailsResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetOffice365OrgDetails
            ' This member is prefixed because the public EndGetOffice365OrgDetails below has an
            ' identical parameter list and a different return type.
            Return MyBase.Channel.EndGetOffice365OrgDetails(result)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOffice365OrgDetails(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.Office365OrgInfo
            ' The cast is needed so that this resolves to the prefixed contract member and not to
            ' this method itself.
            Dim retVal As StagingMainUI.WsAzure.GetOffice365OrgDetailsResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetOffice365OrgDetails(result)
            Return retVal.GetOffice365OrgDetailsResult
        End Function
        
        ''' <summary>
        ''' The details call uses the same three-slot array layout as the GUID call: key at 0, user
        ''' name at 1 and password at 2.
        ''' </summary>
        Private Function OnBeginGetOffice365OrgDetails(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sharedKey As String = CType(inValues(0),String)
            Dim UserName As String = CType(inValues(1),String)
            Dim Password As String = CType(inValues(2),String)
            Return Me.BeginGetOffice365OrgDetails(sharedKey, UserName, Password, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' An exception thrown by the End call is caught by InvokeAsync and reaches handlers
        ''' through e.Error.
        ''' </summary>
        Private Function OnEndGetOffice365OrgDetails(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As StagingMainUI.WsAzure.Office365OrgInfo = Me.EndGetOffice365OrgDetails(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' This runs on the context captured at the start of GetOffice365OrgDetailsAsync, and only
        ''' when at least one handler is attached.
        ''' </summary>
        Private Sub OnGetOffice365OrgDetailsCompleted(ByVal state As Object)
            If (Not (Me.GetOffice365OrgDetailsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' GetOffice365OrgDetailsCompletedEventArgs receives the one-element array that
                ' OnEndGetOffice365OrgDetails returned, holding the Office365OrgInfo.
                RaiseEvent GetOffice365OrgDetailsCompleted(Me, New GetOffice365OrgDetailsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOffice365OrgDetailsAsync(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String)
            ' The short overload passes Nothing as userState.
            Me.GetOffice365OrgDetailsAsync(sharedKey, UserName, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOffice365OrgDetailsAsync(ByVal sharedKey As String, ByVal UserName As String, ByVal Password As String, ByVal userState As Object)
            ' The delegates for this operation are cached in their own fields, separate from the
            ' GUID operation's fields, and each is created once.
            If (Me.onBeginGetOffice365OrgDetailsDelegate Is Nothing) Then
                Me.onBeginGetOffice365OrgDetailsDelegate = AddressOf Me.OnBeginGetOffice365OrgDetails
            End If
            If (Me.onEndGetOffice365OrgDetailsDelegate Is Nothing) Then
                Me.onEndGetOffice365OrgDetailsDelegate = AddressOf Me.OnEndGetOffice365OrgDetails
            End If
            If (Me.onGetOffice365OrgDetailsCompletedDelegate Is Nothing) Then
                Me.onGetOffice365OrgDetailsCompletedDelegate = AddressOf Me.OnGetOffice365OrgDetailsCompleted
            End If
            ' The array order here must stay in step with the indices read in
            ' OnBeginGetOffice365OrgDetails.
            MyBase.InvokeAsync(Me.onBeginGetOffice365OrgDetailsDelegate, New Object() {sharedKey, UserName, Password}, Me.onEndGetOffice365OrgDetailsDelegate, Me.onGetOffice365OrgDetailsCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveNewLDAPInstanceRequest(ByVal request As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest) As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestResponse Implements StagingMainUI.WsAzure.IWSMigration.SaveNewLDAPInstanceRequest
            ' Synchronous contract member that forwards the request message, which carries the
            ' LDAP365InstanceRequest object, to the channel.
            Return MyBase.Channel.SaveNewLDAPInstanceRequest(request)
        End Function
        
        '''<remarks/>
        Public Function SaveNewLDAPInstanceRequest(ByVal sharedKey As String, ByVal LDAP365InstanceRequestData As StagingMainUI.WsAzure.LDAP365InstanceRequest) As Boolean
            ' The caller's LDAP365InstanceRequest object is placed in the message by reference.
            ' Its contents are serialized only when the channel sends the message.
            Dim inValue As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest = New StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest()
            inValue.sharedKey = sharedKey
            inValue.LDAP365InstanceRequestData = LDAP365InstanceRequestData
            ' The interface cast dispatches to the message-taking overload, which is the
            ' implementing member for SaveNewLDAPInstanceRequest.
            Dim retVal As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).SaveNewLDAPInstanceRequest(inValue)
            ' The Boolean returned is whatever SaveNewLDAPInstanceRequestResult holds in the
            ' service's response. This proxy does not interpret that value.
            Return retVal.SaveNewLDAPInstanceRequestResult
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveNewLDAPInstanceRequest(ByVal request As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSaveNewLDAPInstanceRequest
            ' The asynchronous contract member for saving forwards the message to the channel
            ' without changing it.
            Return MyBase.Channel.BeginSaveNewLDAPInstanceRequest(request, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveNewLDAPInstanceRequest(ByVal sharedKey As String, ByVal LDAP365InstanceRequestData As StagingMainUI.WsAzure.LDAP365InstanceRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Two fields are set here, the shared key and the request data, which matches the
            ' two-slot array used by the Async path.
            Dim inValue As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest = New StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest()
            inValue.sharedKey = sharedKey
            inValue.LDAP365InstanceRequestData = LDAP365InstanceRequestData
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSaveNewLDAPInstanceRequest(inValue, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSaveNewLDAPInstanceRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSaveNewLDAPInstanceRequest
            ' The name is prefixed because the public EndSaveNewLDAPInstanceRequest has the same
            ' parameters and returns Boolean instead of the response message.
            Return MyBase.Channel.EndSaveNewLDAPInstanceRequest(result)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndSaveNewLDAPInstanceRequest(ByVal result As System.IAsyncResult) As Boolean
            ' The call reaches the prefixed contract member through the interface and avoids
            ' recursing into this method.
            Dim retVal As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSaveNewLDAPInstanceRequest(result)
            Return retVal.SaveNewLDAPInstanceRequestResult
        End Function
        
        ''' <summary>
        ''' The array is read as index 0 for the shared key and index 1 for the
        ''' LDAP365InstanceRequest. This matches the array built in SaveNewLDAPInstanceRequestAsync.
        ''' </summary>
        Private Function OnBeginSaveNewLDAPInstanceRequest(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sharedKey As String = CType(inValues(0),String)
            ' CType on Object checks the runtime type. An element of any other type would throw
            ' here, inside the InvokeAsync begin step.
            Dim LDAP365InstanceRequestData As StagingMainUI.WsAzure.LDAP365InstanceRequest = CType(inValues(1),StagingMainUI.WsAzure.LDAP365InstanceRequest)
            Return Me.BeginSaveNewLDAPInstanceRequest(sharedKey, LDAP365InstanceRequestData, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Boolean result is boxed into the result array that InvokeAsync passes on to the
        ''' completion step.
        ''' </summary>
        Private Function OnEndSaveNewLDAPInstanceRequest(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndSaveNewLDAPInstanceRequest(result)
            ' The one-element array becomes e.Results for
            ' SaveNewLDAPInstanceRequestCompletedEventArgs.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' The completion handler for saving follows the same guard-then-raise pattern as the other
        ''' operations, and builds event args only when a handler is attached.
        ''' </summary>
        Private Sub OnSaveNewLDAPInstanceRequestCompleted(ByVal state As Object)
            If (Not (Me.SaveNewLDAPInstanceRequestCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' The error, the cancelled flag and userState pass through exactly as InvokeAsync
                ' supplied them.
                RaiseEvent SaveNewLDAPInstanceRequestCompleted(Me, New SaveNewLDAPInstanceRequestCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveNewLDAPInstanceRequestAsync(ByVal sharedKey As String, ByVal LDAP365InstanceRequestData As StagingMainUI.WsAzure.LDAP365InstanceRequest)
            ' The short overload sends the request data with no userState.
            Me.SaveNewLDAPInstanceRequestAsync(sharedKey, LDAP365InstanceRequestData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveNewLDAPInstanceRequestAsync(ByVal sharedKey As String, ByVal LDAP365InstanceRequestData As StagingMainUI.WsAzure.LDAP365InstanceRequest, ByVal userState As Object)
            ' The save operation's three delegates are lazily created and stored in fields of
            ' their own.
            If (Me.onBeginSaveNewLDAPInstanceRequestDelegate Is Nothing) Then
                Me.onBeginSaveNewLDAPInstanceRequestDelegate = AddressOf Me.OnBeginSaveNewLDAPInstanceRequest
            End If
            If (Me.onEndSaveNewLDAPInstanceRequestDelegate Is Nothing) Then
                Me.onEndSaveNewLDAPInstanceRequestDelegate = AddressOf Me.OnEndSaveNewLDAPInstanceRequest
            End If
            If (Me.onSaveNewLDAPInstanceRequestCompletedDelegate Is Nothing) Then
                Me.onSaveNewLDAPInstanceRequestCompletedDelegate = AddressOf Me.OnSaveNewLDAPInstanceRequestCompleted
            End If
            ' The two-element array, shared key first and request data second, must match the
            ' order read in OnBeginSaveNewLDAPInstanceRequest.
            MyBase.InvokeAsync(Me.onBeginSaveNewLDAPInstanceRequestDelegate, New Object() {sharedKey, LDAP365InstanceRequestData}, Me.onEndSaveNewLDAPInstanceRequestDelegate, Me.onSaveNewLDAPInstanceRequestCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WsAzure_IWSMigration_GetNextRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest) As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueResponse Implements StagingMainUI.WsAzure.IWSMigration.GetNextRequestInLDAP365InstanceQueue
            ' This member is declared without Public and under a prefixed name, so outside code
            ' reaches the contract's message form of this operation only through an IWSMigration
            ' reference.
            Return MyBase.Channel.GetNextRequestInLDAP365InstanceQueue(request)
        End Function
        
        '''<remarks/>
        Public Function GetNextRequestInLDAP365InstanceQueue(ByVal sharedKey As String) As StagingMainUI.WsAzure.LDAP365InstanceRequest
            ' The only input for the next-request call is the shared key, wrapped in a request
            ' message.
            Dim inValue As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest = New StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest()
            inValue.sharedKey = sharedKey
            ' The interface cast is the only route to the prefixed implementing member from inside
            ' the class.
            Dim retVal As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetNextRequestInLDAP365InstanceQueue(inValue)
            ' The queue entry the service sends back is returned as it is. This proxy neither
            ' checks it for Nothing nor checks its contents.
            Return retVal.GetNextRequestInLDAP365InstanceQueueResult
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WsAzure_IWSMigration_BeginGetNextRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetNextRequestInLDAP365InstanceQueue
            ' The asynchronous contract member is also non-Public and prefixed, and it forwards to
            ' the channel.
            Return MyBase.Channel.BeginGetNextRequestInLDAP365InstanceQueue(request, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetNextRequestInLDAP365InstanceQueue(ByVal sharedKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The public Begin overload wraps the shared key and then dispatches through the
            ' interface to the prefixed member above.
            Dim inValue As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest = New StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest()
            inValue.sharedKey = sharedKey
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetNextRequestInLDAP365InstanceQueue(inValue, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetNextRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetNextRequestInLDAP365InstanceQueue
            ' The name is prefixed to avoid a clash with the public End below, which has the same
            ' parameters.
            Return MyBase.Channel.EndGetNextRequestInLDAP365InstanceQueue(result)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetNextRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.LDAP365InstanceRequest
            ' The interface cast dispatches to the prefixed member and unwraps the queue entry
            ' from the response.
            Dim retVal As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetNextRequestInLDAP365InstanceQueue(result)
            Return retVal.GetNextRequestInLDAP365InstanceQueueResult
        End Function
        
        ''' <summary>
        ''' The array for this operation holds a single element, the shared key at index 0.
        ''' </summary>
        Private Function OnBeginGetNextRequestInLDAP365InstanceQueue(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sharedKey As String = CType(inValues(0),String)
            Return Me.BeginGetNextRequestInLDAP365InstanceQueue(sharedKey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The LDAP365InstanceRequest is wrapped in a one-element array for InvokeAsync.
        ''' </summary>
        Private Function OnEndGetNextRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As StagingMainUI.WsAzure.LDAP365InstanceRequest = Me.EndGetNextRequestInLDAP365InstanceQueue(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' This raises GetNextRequestInLDAP365InstanceQueueCompleted only when the event's backing
        ''' field holds at least one handler.
        ''' </summary>
        Private Sub OnGetNextRequestInLDAP365InstanceQueueCompleted(ByVal state As Object)
            If (Not (Me.GetNextRequestInLDAP365InstanceQueueCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' The event args receive e.Results, which is the array returned by
                ' OnEndGetNextRequestInLDAP365InstanceQueue.
                RaiseEvent GetNextRequestInLDAP365InstanceQueueCompleted(Me, New GetNextRequestInLDAP365InstanceQueueCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetNextRequestInLDAP365InstanceQueueAsync(ByVal sharedKey As String)
            ' The short overload supplies Nothing as userState.
            Me.GetNextRequestInLDAP365InstanceQueueAsync(sharedKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetNextRequestInLDAP365InstanceQueueAsync(ByVal sharedKey As String, ByVal userState As Object)
            ' The three delegates for the next-request operation are each created on first use and
            ' then reused.
            If (Me.onBeginGetNextRequestInLDAP365InstanceQueueDelegate Is Nothing) Then
                Me.onBeginGetNextRequestInLDAP365InstanceQueueDelegate = AddressOf Me.OnBeginGetNextRequestInLDAP365InstanceQueue
            End If
            If (Me.onEndGetNextRequestInLDAP365InstanceQueueDelegate Is Nothing) Then
                Me.onEndGetNextRequestInLDAP365InstanceQueueDelegate = AddressOf Me.OnEndGetNextRequestInLDAP365InstanceQueue
            End If
            If (Me.onGetNextRequestInLDAP365InstanceQueueCompletedDelegate Is Nothing) Then
                Me.onGetNextRequestInLDAP365InstanceQueueCompletedDelegate = AddressOf Me.OnGetNextRequestInLDAP365InstanceQueueCompleted
            End If
            ' The single-element argument array matches
            ' OnBeginGetNextRequestInLDAP365InstanceQueue, which reads only index 0.
            MyBase.InvokeAsync(Me.onBeginGetNextRequestInLDAP365InstanceQueueDelegate, New Object() {sharedKey}, Me.onEndGetNextRequestInLDAP365InstanceQueueDelegate, Me.onGetNextRequestInLDAP365InstanceQueueCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DeleteRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest) As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueResponse Implements StagingMainUI.WsAzure.IWSMigration.DeleteRequestInLDAP365InstanceQueue
            ' Synchronous contract member for deleting that returns the response message from the
            ' channel.
            Return MyBase.Channel.DeleteRequestInLDAP365InstanceQueue(request)
        End Function
        
        '''<remarks/>
        Public Sub DeleteRequestInLDAP365InstanceQueue(ByVal sharedKey As String, ByVal OrgGuid As String)
            ' The entry to delete is named by OrgGuid, which is sent along with the shared key.
            Dim inValue As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest = New StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest()
            inValue.sharedKey = sharedKey
            inValue.OrgGuid = OrgGuid
            ' The response message is discarded, so the caller sees only whether the call returned
            ' or threw.
            CType(Me,StagingMainUI.WsAzure.IWSMigration).DeleteRequestInLDAP365InstanceQueue(inValue)
        End Sub
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDeleteRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginDeleteRequestInLDAP365InstanceQueue
            ' The asynchronous delete contract member forwards the message straight to the
            ' channel.
            Return MyBase.Channel.BeginDeleteRequestInLDAP365InstanceQueue(request, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginDeleteRequestInLDAP365InstanceQueue(ByVal sharedKey As String, ByVal OrgGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same two fields are set as in the synchronous delete overload.
            Dim inValue As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest = New StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest()
            inValue.sharedKey = sharedKey
            inValue.OrgGuid = OrgGuid
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginDeleteRequestInLDAP365InstanceQueue(inValue, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndDeleteRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueResponse Implements StagingMainUI.WsAzure.IWSMigration.EndDeleteRequestInLDAP365InstanceQueue
            ' This member is prefixed because the public EndDeleteRequestInLDAP365InstanceQueue is
            ' a Sub with the same parameter and cannot share the name.
            Return MyBase.Channel.EndDeleteRequestInLDAP365InstanceQueue(result)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Sub EndDeleteRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult)
            ' The interface call completes the operation and discards the response. Faults from
            ' the service therefore show up only as exceptions here.
            CType(Me,StagingMainUI.WsAzure.IWSMigration).EndDeleteRequestInLDAP365InstanceQueue(result)
        End Sub
        
        ''' <summary>
        ''' The delete operation uses a two-slot array: shared key at index 0 and OrgGuid at index
        ''' 1.
        ''' </summary>
        Private Function OnBeginDeleteRequestInLDAP365InstanceQueue(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sharedKey As String = CType(inValues(0),String)
            Dim OrgGuid As String = CType(inValues(1),String)
            Return Me.BeginDeleteRequestInLDAP365InstanceQueue(sharedKey, OrgGuid, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completing the call still matters even though there is no result, because any fault
        ''' surfaces here and InvokeAsync passes it on as e.Error.
        ''' </summary>
        Private Function OnEndDeleteRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As Object()
            Me.EndDeleteRequestInLDAP365InstanceQueue(result)
            ' Nothing is returned because the operation has no result. The completion handler
            ' below never reads e.Results.
            Return Nothing
        End Function
        
        ''' <summary>
        ''' Unlike the other operations, deletion is reported through plain AsyncCompletedEventArgs.
        ''' </summary>
        Private Sub OnDeleteRequestInLDAP365InstanceQueueCompleted(ByVal state As Object)
            If (Not (Me.DeleteRequestInLDAP365InstanceQueueCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' Only the error, the cancelled flag and userState are forwarded, since no result
                ' array exists for this operation.
                RaiseEvent DeleteRequestInLDAP365InstanceQueueCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteRequestInLDAP365InstanceQueueAsync(ByVal sharedKey As String, ByVal OrgGuid As String)
            ' The short overload issues the delete with no userState.
            Me.DeleteRequestInLDAP365InstanceQueueAsync(sharedKey, OrgGuid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteRequestInLDAP365InstanceQueueAsync(ByVal sharedKey As String, ByVal OrgGuid As String, ByVal userState As Object)
            ' The delete operation's three delegates are lazily created and cached in fields, like
            ' those of the other four operations.
            If (Me.onBeginDeleteRequestInLDAP365InstanceQueueDelegate Is Nothing) Then
                Me.onBeginDeleteRequestInLDAP365InstanceQueueDelegate = AddressOf Me.OnBeginDeleteRequestInLDAP365InstanceQueue
            End If
            If (Me.onEndDeleteRequestInLDAP365InstanceQueueDelegate Is Nothing) Then
                Me.onEndDeleteRequestInLDAP365InstanceQueueDelegate = AddressOf Me.OnEndDeleteRequestInLDAP365InstanceQueue
            End If
            If (Me.onDeleteRequestInLDAP365InstanceQueueCompletedDelegate Is Nothing) Then
                Me.onDeleteRequestInLDAP365InstanceQueueCompletedDelegate = AddressOf Me.OnDeleteRequestInLDAP365InstanceQueueCompleted
            End If
            ' The argument array holds the shared key and then OrgGuid, in the order
            ' OnBeginDeleteRequestInLDAP365InstanceQueue reads them.
            MyBase.InvokeAsync(Me.onBeginDeleteRequestInLDAP365InstanceQueueDelegate, New Object() {sharedKey, OrgGuid}, Me.onEndDeleteRequestInLDAP365InstanceQueueDelegate, Me.onDeleteRequestInLDAP365InstanceQueueCompletedDelegate, userState)
        End Sub
        
    End Class
    
End Namespace
