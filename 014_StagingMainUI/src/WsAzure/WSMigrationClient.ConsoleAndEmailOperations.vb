' Wraps the IWSMigration service contract for callers in up to three styles: a blocking call, a
' Begin/End pair, and an event-based XxxAsync method. The operations cover listing migration
' consoles and users, sending email with or without an attachment, and setting, reading and
' listing console messages. A blocking or Begin wrapper copies its flat parameters into a request
' object and calls through the IWSMigration cast. That reaches the Implements method, which
' forwards to MyBase.Channel, and the wrapper then unwraps the response's result property.
' XxxAsync caches three delegates in instance fields and hands its arguments to
' ClientBase.InvokeAsync as an Object array, and the private OnBegin, OnEnd and OnCompleted
' helpers unpack that array, wrap the result and raise the XxxCompleted event. Two rules tie the
' styles together: an End call needs the IAsyncResult from its matching Begin, and the array order
' in each XxxAsync must match the indexes its OnBegin reads.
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
        ''' Begin delegate that ClientBase.InvokeAsync calls with the array built in
        ''' GetAllMigrationConsolesAsync. Slot 0 is the only slot and holds the shared key, so the
        ''' two must stay in step.
        ''' </summary>
        Private Function OnBeginGetAllMigrationConsoles(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' With Option Strict On, CType from Object is a checked conversion. A value in slot 0
            ' that is not a String (or Nothing) throws InvalidCastException instead of being
            ' silently converted.
            Dim SharedKey As String = CType(inValues(0),String)
            Return Me.BeginGetAllMigrationConsoles(SharedKey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End delegate for the event-based path. It finishes the call and packs the result so that
        ''' ClientBase can hand it to the completed callback as e.Results.
        ''' </summary>
        Private Function OnEndGetAllMigrationConsoles(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As SQLMigrationConsoles = Me.EndGetAllMigrationConsoles(result)
            ' A single-element array is the shape that GetAllMigrationConsolesCompletedEventArgs
            ' receives as its results. Returning the bare object would not fit the Object()
            ' signature InvokeAsync expects.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion callback that InvokeAsync runs once the End delegate has finished, or once an
        ''' error has been captured. State is the InvokeAsyncCompletedEventArgs that ClientBase
        ''' built for this call.
        ''' </summary>
        Private Sub OnGetAllMigrationConsolesCompleted(ByVal state As Object)
            ' GetAllMigrationConsolesCompletedEvent is the hidden backing field of the event.
            ' Testing it skips the cast and the allocation of event args when nobody has
            ' subscribed.
            If (Not (Me.GetAllMigrationConsolesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' Passes Error, Cancelled and UserState through unchanged. A failed call therefore
                ' still raises the event, and subscribers must check e.Error before reading the
                ' result.
                RaiseEvent GetAllMigrationConsolesCompleted(Me, New GetAllMigrationConsolesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Convenience overload with no user state, so e.UserState in the completed event is
        ''' Nothing. Two overlapping calls made this way cannot be told apart by state.
        ''' </summary>
        Public Overloads Sub GetAllMigrationConsolesAsync(ByVal SharedKey As String)
            Me.GetAllMigrationConsolesAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based entry point. It returns at once, and the outcome arrives only through
        ''' GetAllMigrationConsolesCompleted, including any failure.
        ''' </summary>
        Public Overloads Sub GetAllMigrationConsolesAsync(ByVal SharedKey As String, ByVal userState As Object)
            ' The three delegates are created on first use and then reused by every later call on
            ' this instance. No new delegate is allocated per call.
            If (Me.onBeginGetAllMigrationConsolesDelegate Is Nothing) Then
                Me.onBeginGetAllMigrationConsolesDelegate = AddressOf Me.OnBeginGetAllMigrationConsoles
            End If
            If (Me.onEndGetAllMigrationConsolesDelegate Is Nothing) Then
                Me.onEndGetAllMigrationConsolesDelegate = AddressOf Me.OnEndGetAllMigrationConsoles
            End If
            If (Me.onGetAllMigrationConsolesCompletedDelegate Is Nothing) Then
                Me.onGetAllMigrationConsolesCompletedDelegate = AddressOf Me.OnGetAllMigrationConsolesCompleted
            End If
            ' InvokeAsync runs the Begin delegate with the packed array, then the End delegate,
            ' then posts the completed delegate through an AsyncOperation created with userState.
            ' Subscribers therefore normally run on the synchronization context that was current
            ' when this method was called, such as a UI thread.
            MyBase.InvokeAsync(Me.onBeginGetAllMigrationConsolesDelegate, New Object() {SharedKey}, Me.onEndGetAllMigrationConsolesDelegate, Me.onGetAllMigrationConsolesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Explicit implementation of the contract's GetAllMigrationUsers. It takes and returns the
        ''' whole message objects, and the EditorBrowsable Advanced attribute keeps it out of
        ''' default IntelliSense in favour of the flat-parameter overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_GetAllMigrationUsers(ByVal request As StagingMainUI.WsAzure.GetAllMigrationUsersRequest) As StagingMainUI.WsAzure.GetAllMigrationUsersResponse Implements StagingMainUI.WsAzure.IWSMigration.GetAllMigrationUsers
            Return MyBase.Channel.GetAllMigrationUsers(request)
        End Function
        
        ''' <summary>
        ''' Blocking call that hides the request and response message types. The caller supplies
        ''' only the shared key and receives the MigrationUsersDataTable carried by the response.
        ''' </summary>
        Public Function GetAllMigrationUsers(ByVal SharedKey As String) As StagingMainUI.WsAzure.DsMigrationDB.MigrationUsersDataTable
            Dim inValue As StagingMainUI.WsAzure.GetAllMigrationUsersRequest = New StagingMainUI.WsAzure.GetAllMigrationUsersRequest()
            inValue.SharedKey = SharedKey
            ' The cast to IWSMigration makes the call dispatch to
            ' WsAzure_IWSMigration_GetAllMigrationUsers, the method bound by Implements, which
            ' goes to the channel. A plain Me.GetAllMigrationUsers call would resolve to this
            ' String overload instead.
            Dim retVal As StagingMainUI.WsAzure.GetAllMigrationUsersResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetAllMigrationUsers(inValue)
            ' The response object is discarded after its result is read. The table it returns may
            ' be Nothing if the reply carried none.
            Return retVal.GetAllMigrationUsersResult
        End Function
        
        ''' <summary>
        ''' Interface-bound Begin half of GetAllMigrationUsers. It starts the channel's asynchronous
        ''' call with the full request message, and callback and asyncState pass to the channel as
        ''' they are.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_BeginGetAllMigrationUsers(ByVal request As StagingMainUI.WsAzure.GetAllMigrationUsersRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetAllMigrationUsers
            Return MyBase.Channel.BeginGetAllMigrationUsers(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Flat-parameter Begin. It builds the same request as the blocking GetAllMigrationUsers,
        ''' so the two paths send identical messages for the same key.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetAllMigrationUsers(ByVal SharedKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetAllMigrationUsersRequest = New StagingMainUI.WsAzure.GetAllMigrationUsersRequest()
            inValue.SharedKey = SharedKey
            ' The IAsyncResult returned here must later go to EndGetAllMigrationUsers on this same
            ' client to collect the table or any fault.
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetAllMigrationUsers(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Interface-bound End half. It returns the whole response message and surfaces any fault
        ''' from the channel call here rather than in the Begin call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetAllMigrationUsers(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetAllMigrationUsersResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetAllMigrationUsers
            Return MyBase.Channel.EndGetAllMigrationUsers(result)
        End Function
        
        ''' <summary>
        ''' Flat End that unwraps the MigrationUsersDataTable. OnEndGetAllMigrationUsers uses it on
        ''' the event-based path.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetAllMigrationUsers(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DsMigrationDB.MigrationUsersDataTable
            Dim retVal As StagingMainUI.WsAzure.GetAllMigrationUsersResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetAllMigrationUsers(result)
            Return retVal.GetAllMigrationUsersResult
        End Function
        
        ''' <summary>
        ''' Begin delegate for GetAllMigrationUsersAsync. Index 0 must match the single-element
        ''' array that method builds.
        ''' </summary>
        Private Function OnBeginGetAllMigrationUsers(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Return Me.BeginGetAllMigrationUsers(SharedKey, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the table as the lone element of e.Results for
        ''' GetAllMigrationUsersCompletedEventArgs.
        ''' </summary>
        Private Function OnEndGetAllMigrationUsers(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As StagingMainUI.WsAzure.DsMigrationDB.MigrationUsersDataTable = Me.EndGetAllMigrationUsers(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetAllMigrationUsersCompleted only when the event has subscribers, carrying the
        ''' result array, error, cancel flag and user state from ClientBase.
        ''' </summary>
        Private Sub OnGetAllMigrationUsersCompleted(ByVal state As Object)
            If (Not (Me.GetAllMigrationUsersCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetAllMigrationUsersCompleted(Me, New GetAllMigrationUsersCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without user state. It forwards Nothing, so e.UserState in the completed event
        ''' is Nothing.
        ''' </summary>
        Public Overloads Sub GetAllMigrationUsersAsync(ByVal SharedKey As String)
            Me.GetAllMigrationUsersAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily fills the three cached delegate fields for this operation, then starts the call.
        ''' The outcome, including any exception from the End call, is reported only through
        ''' GetAllMigrationUsersCompleted.
        ''' </summary>
        Public Overloads Sub GetAllMigrationUsersAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.onBeginGetAllMigrationUsersDelegate Is Nothing) Then
                Me.onBeginGetAllMigrationUsersDelegate = AddressOf Me.OnBeginGetAllMigrationUsers
            End If
            If (Me.onEndGetAllMigrationUsersDelegate Is Nothing) Then
                Me.onEndGetAllMigrationUsersDelegate = AddressOf Me.OnEndGetAllMigrationUsers
            End If
            If (Me.onGetAllMigrationUsersCompletedDelegate Is Nothing) Then
                Me.onGetAllMigrationUsersCompletedDelegate = AddressOf Me.OnGetAllMigrationUsersCompleted
            End If
            ' The Object array is the only channel between this method and
            ' OnBeginGetAllMigrationUsers. Adding a parameter means changing both sides at the
            ' same index.
            MyBase.InvokeAsync(Me.onBeginGetAllMigrationUsersDelegate, New Object() {SharedKey}, Me.onEndGetAllMigrationUsersDelegate, Me.onGetAllMigrationUsersCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface implementation for SendEmail that sends a ready-made request message. It
        ''' shares its name with the flat Sub below and differs from it only by parameter list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SendEmail(ByVal request As StagingMainUI.WsAzure.SendEmailRequest) As StagingMainUI.WsAzure.SendEmailResponse Implements StagingMainUI.WsAzure.IWSMigration.SendEmail
            Return MyBase.Channel.SendEmail(request)
        End Function
        
        ''' <summary>
        ''' Blocking send. It copies the seven arguments into a SendEmailRequest, and the response
        ''' returned by the service is read and discarded, so only exceptions signal failure.
        ''' </summary>
        Public Sub SendEmail(ByVal SharedKey As String, ByVal Message As String, ByVal Subject As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean)
            Dim inValue As StagingMainUI.WsAzure.SendEmailRequest = New StagingMainUI.WsAzure.SendEmailRequest()
            inValue.SharedKey = SharedKey
            inValue.Message = Message
            inValue.Subject = Subject
            inValue.Tolist = Tolist
            inValue.CcList = CcList
            inValue.BccList = BccList
            inValue.IsHTML = IsHTML
            ' Calls through the interface so overload resolution picks the request-message
            ' SendEmail above and not this Sub again. The returned SendEmailResponse is ignored.
            CType(Me,StagingMainUI.WsAzure.IWSMigration).SendEmail(inValue)
        End Sub
        
        ''' <summary>
        ''' Interface-bound Begin for SendEmail. It passes the prepared request straight to the
        ''' channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSendEmail(ByVal request As StagingMainUI.WsAzure.SendEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSendEmail
            Return MyBase.Channel.BeginSendEmail(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Flat Begin that fills the request exactly as the blocking SendEmail does, then starts
        ''' the channel call. Pair it with EndSendEmail.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSendEmail(ByVal SharedKey As String, ByVal Message As String, ByVal Subject As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SendEmailRequest = New StagingMainUI.WsAzure.SendEmailRequest()
            inValue.SharedKey = SharedKey
            inValue.Message = Message
            inValue.Subject = Subject
            inValue.Tolist = Tolist
            inValue.CcList = CcList
            inValue.BccList = BccList
            inValue.IsHTML = IsHTML
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSendEmail(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Interface-bound End that returns the SendEmailResponse from the channel. Faults from the
        ''' send surface here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSendEmail(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SendEmailResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSendEmail
            Return MyBase.Channel.EndSendEmail(result)
        End Function
        
        ''' <summary>
        ''' Flat End with no return value. It exists so that completion and faults are observed even
        ''' though the response is unused.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Sub EndSendEmail(ByVal result As System.IAsyncResult)
            CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSendEmail(result)
        End Sub
        
        ''' <summary>
        ''' Unpacks the seven-slot array from SendEmailAsync. Slots 0 to 6 hold the key, message,
        ''' subject, To list, Cc list, Bcc list and HTML flag, in exactly the order the array
        ''' literal in SendEmailAsync uses.
        ''' </summary>
        Private Function OnBeginSendEmail(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Message As String = CType(inValues(1),String)
            Dim Subject As String = CType(inValues(2),String)
            Dim Tolist() As String = CType(inValues(3),String())
            Dim CcList() As String = CType(inValues(4),String())
            Dim BccList() As String = CType(inValues(5),String())
            ' IsHTML arrives boxed in slot 6. If the array order ever drifted so that slot 6 held
            ' one of the String() lists, this CType would throw InvalidCastException, and
            ' InvokeAsync would report it in place of the send.
            Dim IsHTML As Boolean = CType(inValues(6),Boolean)
            Return Me.BeginSendEmail(SharedKey, Message, Subject, Tolist, CcList, BccList, IsHTML, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End delegate for a call with no result. It still calls EndSendEmail so that a fault is
        ''' raised and captured as e.Error.
        ''' </summary>
        Private Function OnEndSendEmail(ByVal result As System.IAsyncResult) As Object()
            Me.EndSendEmail(result)
            ' Nothing is returned because OnSendEmailCompleted builds plain
            ' AsyncCompletedEventArgs and never reads e.Results.
            Return Nothing
        End Function
        
        ''' <summary>
        ''' Completion callback for SendEmailAsync. It raises SendEmailCompleted with only error,
        ''' cancel and user state, since there is no result to pass on.
        ''' </summary>
        Private Sub OnSendEmailCompleted(ByVal state As Object)
            If (Not (Me.SendEmailCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' AsyncCompletedEventArgs is enough here. Subscribers learn success by finding
                ' e.Error equal to Nothing and e.Cancelled equal to False.
                RaiseEvent SendEmailCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fire-and-forget style overload. It forwards Nothing as user state, so completions of
        ''' several sends made this way look alike.
        ''' </summary>
        Public Overloads Sub SendEmailAsync(ByVal SharedKey As String, ByVal Message As String, ByVal Subject As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean)
            Me.SendEmailAsync(SharedKey, Message, Subject, Tolist, CcList, BccList, IsHTML, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based send. It caches its three delegates on first use, packs the arguments and
        ''' returns before the message is sent.
        ''' </summary>
        Public Overloads Sub SendEmailAsync(ByVal SharedKey As String, ByVal Message As String, ByVal Subject As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal userState As Object)
            If (Me.onBeginSendEmailDelegate Is Nothing) Then
                Me.onBeginSendEmailDelegate = AddressOf Me.OnBeginSendEmail
            End If
            If (Me.onEndSendEmailDelegate Is Nothing) Then
                Me.onEndSendEmailDelegate = AddressOf Me.OnEndSendEmail
            End If
            If (Me.onSendEmailCompletedDelegate Is Nothing) Then
                Me.onSendEmailCompletedDelegate = AddressOf Me.OnSendEmailCompleted
            End If
            ' Element order here defines the index contract read by OnBeginSendEmail, with the key
            ' at 0 and IsHTML at 6. The Boolean is boxed into the array.
            MyBase.InvokeAsync(Me.onBeginSendEmailDelegate, New Object() {SharedKey, Message, Subject, Tolist, CcList, BccList, IsHTML}, Me.onEndSendEmailDelegate, Me.onSendEmailCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface implementation that sends an attachment request message straight through the
        ''' channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SendEmailwithAttachment(ByVal request As StagingMainUI.WsAzure.SendEmailwithAttachmentRequest) As StagingMainUI.WsAzure.SendEmailwithAttachmentResponse Implements StagingMainUI.WsAzure.IWSMigration.SendEmailwithAttachment
            Return MyBase.Channel.SendEmailwithAttachment(request)
        End Function
        
        ''' <summary>
        ''' Blocking send with attachment. It adds the attachment bytes and name to the same fields
        ''' the plain SendEmail uses, and the response is not read.
        ''' </summary>
        Public Sub SendEmailwithAttachment(ByVal SharedKey As String, ByVal Message As String, ByVal subject As String, ByVal Attachment() As Byte, ByVal AttachmentName As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean)
            Dim inValue As StagingMainUI.WsAzure.SendEmailwithAttachmentRequest = New StagingMainUI.WsAzure.SendEmailwithAttachmentRequest()
            inValue.SharedKey = SharedKey
            inValue.Message = Message
            inValue.subject = subject
            inValue.Attachment = Attachment
            inValue.AttachmentName = AttachmentName
            inValue.Tolist = Tolist
            inValue.CcList = CcList
            inValue.BccList = BccList
            inValue.IsHTML = IsHTML
            ' The cast routes to the request-message SendEmailwithAttachment above. Without it,
            ' the call would bind back to this flat Sub.
            CType(Me,StagingMainUI.WsAzure.IWSMigration).SendEmailwithAttachment(inValue)
        End Sub
        
        ''' <summary>
        ''' Interface-bound Begin for the attachment send. The prepared request goes unchanged to
        ''' the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSendEmailwithAttachment(ByVal request As StagingMainUI.WsAzure.SendEmailwithAttachmentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSendEmailwithAttachment
            Return MyBase.Channel.BeginSendEmailwithAttachment(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Flat Begin that fills all nine request fields in the same way as the blocking overload.
        ''' Pair it with EndSendEmailwithAttachment.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSendEmailwithAttachment(ByVal SharedKey As String, ByVal Message As String, ByVal subject As String, ByVal Attachment() As Byte, ByVal AttachmentName As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SendEmailwithAttachmentRequest = New StagingMainUI.WsAzure.SendEmailwithAttachmentRequest()
            inValue.SharedKey = SharedKey
            inValue.Message = Message
            inValue.subject = subject
            inValue.Attachment = Attachment
            inValue.AttachmentName = AttachmentName
            inValue.Tolist = Tolist
            inValue.CcList = CcList
            inValue.BccList = BccList
            inValue.IsHTML = IsHTML
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSendEmailwithAttachment(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Interface-bound End returning the attachment response. Faults from the send are raised
        ''' here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSendEmailwithAttachment(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SendEmailwithAttachmentResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSendEmailwithAttachment
            Return MyBase.Channel.EndSendEmailwithAttachment(result)
        End Function
        
        ''' <summary>
        ''' Flat End that completes the call and lets faults propagate, discarding the response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Sub EndSendEmailwithAttachment(ByVal result As System.IAsyncResult)
            CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSendEmailwithAttachment(result)
        End Sub
        
        ''' <summary>
        ''' Unpacks nine slots. The attachment bytes sit at 3 and its name at 4, which pushes the
        ''' three address lists to 5, 6 and 7 and IsHTML to 8.
        ''' </summary>
        Private Function OnBeginSendEmailwithAttachment(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Message As String = CType(inValues(1),String)
            Dim subject As String = CType(inValues(2),String)
            Dim Attachment() As Byte = CType(inValues(3),Byte())
            Dim AttachmentName As String = CType(inValues(4),String)
            Dim Tolist() As String = CType(inValues(5),String())
            Dim CcList() As String = CType(inValues(6),String())
            Dim BccList() As String = CType(inValues(7),String())
            ' As in OnBeginSendEmail, a mismatch between this index and the array built in
            ' SendEmailwithAttachmentAsync shows up as an InvalidCastException reported through
            ' e.Error.
            Dim IsHTML As Boolean = CType(inValues(8),Boolean)
            Return Me.BeginSendEmailwithAttachment(SharedKey, Message, subject, Attachment, AttachmentName, Tolist, CcList, BccList, IsHTML, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Calls the End method only to observe completion or a fault. It returns Nothing because
        ''' there is no result.
        ''' </summary>
        Private Function OnEndSendEmailwithAttachment(ByVal result As System.IAsyncResult) As Object()
            Me.EndSendEmailwithAttachment(result)
            Return Nothing
        End Function
        
        ''' <summary>
        ''' Raises SendEmailwithAttachmentCompleted with error, cancel and user state only, and only
        ''' when the event has subscribers.
        ''' </summary>
        Private Sub OnSendEmailwithAttachmentCompleted(ByVal state As Object)
            If (Not (Me.SendEmailwithAttachmentCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SendEmailwithAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without user state that forwards Nothing.
        ''' </summary>
        Public Overloads Sub SendEmailwithAttachmentAsync(ByVal SharedKey As String, ByVal Message As String, ByVal subject As String, ByVal Attachment() As Byte, ByVal AttachmentName As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean)
            Me.SendEmailwithAttachmentAsync(SharedKey, Message, subject, Attachment, AttachmentName, Tolist, CcList, BccList, IsHTML, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based attachment send. Its three delegates are cached on first use, and the call
        ''' returns immediately while the send runs.
        ''' </summary>
        Public Overloads Sub SendEmailwithAttachmentAsync(ByVal SharedKey As String, ByVal Message As String, ByVal subject As String, ByVal Attachment() As Byte, ByVal AttachmentName As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal userState As Object)
            If (Me.onBeginSendEmailwithAttachmentDelegate Is Nothing) Then
                Me.onBeginSendEmailwithAttachmentDelegate = AddressOf Me.OnBeginSendEmailwithAttachment
            End If
            If (Me.onEndSendEmailwithAttachmentDelegate Is Nothing) Then
                Me.onEndSendEmailwithAttachmentDelegate = AddressOf Me.OnEndSendEmailwithAttachment
            End If
            If (Me.onSendEmailwithAttachmentCompletedDelegate Is Nothing) Then
                Me.onSendEmailwithAttachmentCompletedDelegate = AddressOf Me.OnSendEmailwithAttachmentCompleted
            End If
            ' Array order must stay aligned with OnBeginSendEmailwithAttachment, which reads the
            ' key at 0, Attachment at 3 and IsHTML at 8.
            MyBase.InvokeAsync(Me.onBeginSendEmailwithAttachmentDelegate, New Object() {SharedKey, Message, subject, Attachment, AttachmentName, Tolist, CcList, BccList, IsHTML}, Me.onEndSendEmailwithAttachmentDelegate, Me.onSendEmailwithAttachmentCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface implementation for SetConsoleMessage that passes the request message to the
        ''' channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetConsoleMessage(ByVal request As StagingMainUI.WsAzure.SetConsoleMessageRequest) As StagingMainUI.WsAzure.SetConsoleMessageResponse Implements StagingMainUI.WsAzure.IWSMigration.SetConsoleMessage
            Return MyBase.Channel.SetConsoleMessage(request)
        End Function
        
        ''' <summary>
        ''' Blocking call that wraps a ConsoleMessage with the shared key. The service's response is
        ''' discarded.
        ''' </summary>
        Public Sub SetConsoleMessage(ByVal SharedKey As String, ByVal Message As StagingMainUI.WsAzure.ConsoleMessage)
            Dim inValue As StagingMainUI.WsAzure.SetConsoleMessageRequest = New StagingMainUI.WsAzure.SetConsoleMessageRequest()
            inValue.SharedKey = SharedKey
            inValue.Message = Message
            CType(Me,StagingMainUI.WsAzure.IWSMigration).SetConsoleMessage(inValue)
        End Sub
        
        ''' <summary>
        ''' Interface-bound Begin for SetConsoleMessage.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSetConsoleMessage(ByVal request As StagingMainUI.WsAzure.SetConsoleMessageRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSetConsoleMessage
            Return MyBase.Channel.BeginSetConsoleMessage(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Flat Begin that builds the same two-field request as the blocking overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSetConsoleMessage(ByVal SharedKey As String, ByVal Message As StagingMainUI.WsAzure.ConsoleMessage, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SetConsoleMessageRequest = New StagingMainUI.WsAzure.SetConsoleMessageRequest()
            inValue.SharedKey = SharedKey
            inValue.Message = Message
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSetConsoleMessage(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Interface-bound End returning the SetConsoleMessage response. Faults surface here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSetConsoleMessage(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SetConsoleMessageResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSetConsoleMessage
            Return MyBase.Channel.EndSetConsoleMessage(result)
        End Function
        
        ''' <summary>
        ''' Flat End that completes the call with no result.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Sub EndSetConsoleMessage(ByVal result As System.IAsyncResult)
            CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSetConsoleMessage(result)
        End Sub
        
        ''' <summary>
        ''' Reads the key from slot 0 and the ConsoleMessage from slot 1, matching the order in
        ''' SetConsoleMessageAsync.
        ''' </summary>
        Private Function OnBeginSetConsoleMessage(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Message As StagingMainUI.WsAzure.ConsoleMessage = CType(inValues(1),StagingMainUI.WsAzure.ConsoleMessage)
            Return Me.BeginSetConsoleMessage(SharedKey, Message, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes the call only for its side effect of raising faults. Nothing is returned, since
        ''' the completed handler reads no results.
        ''' </summary>
        Private Function OnEndSetConsoleMessage(ByVal result As System.IAsyncResult) As Object()
            Me.EndSetConsoleMessage(result)
            Return Nothing
        End Function
        
        ''' <summary>
        ''' Raises SetConsoleMessageCompleted with plain AsyncCompletedEventArgs when the event has
        ''' subscribers.
        ''' </summary>
        Private Sub OnSetConsoleMessageCompleted(ByVal state As Object)
            If (Not (Me.SetConsoleMessageCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SetConsoleMessageCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without user state.
        ''' </summary>
        Public Overloads Sub SetConsoleMessageAsync(ByVal SharedKey As String, ByVal Message As StagingMainUI.WsAzure.ConsoleMessage)
            Me.SetConsoleMessageAsync(SharedKey, Message, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based SetConsoleMessage. It caches its delegates on first use and returns before
        ''' the service call finishes.
        ''' </summary>
        Public Overloads Sub SetConsoleMessageAsync(ByVal SharedKey As String, ByVal Message As StagingMainUI.WsAzure.ConsoleMessage, ByVal userState As Object)
            If (Me.onBeginSetConsoleMessageDelegate Is Nothing) Then
                Me.onBeginSetConsoleMessageDelegate = AddressOf Me.OnBeginSetConsoleMessage
            End If
            If (Me.onEndSetConsoleMessageDelegate Is Nothing) Then
                Me.onEndSetConsoleMessageDelegate = AddressOf Me.OnEndSetConsoleMessage
            End If
            If (Me.onSetConsoleMessageCompletedDelegate Is Nothing) Then
                Me.onSetConsoleMessageCompletedDelegate = AddressOf Me.OnSetConsoleMessageCompleted
            End If
            ' Slot order, key then message, is the contract with OnBeginSetConsoleMessage.
            MyBase.InvokeAsync(Me.onBeginSetConsoleMessageDelegate, New Object() {SharedKey, Message}, Me.onEndSetConsoleMessageDelegate, Me.onSetConsoleMessageCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface implementation for GetConsoleMessages that forwards the request message to the
        ''' channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetConsoleMessages(ByVal request As StagingMainUI.WsAzure.GetConsoleMessagesRequest) As StagingMainUI.WsAzure.GetConsoleMessagesResponse Implements StagingMainUI.WsAzure.IWSMigration.GetConsoleMessages
            Return MyBase.Channel.GetConsoleMessages(request)
        End Function
        
        ''' <summary>
        ''' Blocking fetch of the console messages for one OrgGuid. It returns the array carried by
        ''' the response, which the caller should expect may be Nothing.
        ''' </summary>
        Public Function GetConsoleMessages(ByVal SharedKey As String, ByVal OrgGuid As String) As StagingMainUI.WsAzure.ConsoleMessage()
            Dim inValue As StagingMainUI.WsAzure.GetConsoleMessagesRequest = New StagingMainUI.WsAzure.GetConsoleMessagesRequest()
            inValue.SharedKey = SharedKey
            inValue.OrgGuid = OrgGuid
            Dim retVal As StagingMainUI.WsAzure.GetConsoleMessagesResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetConsoleMessages(inValue)
            Return retVal.GetConsoleMessagesResult
        End Function
        
        ''' <summary>
        ''' Interface-bound Begin for GetConsoleMessages.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetConsoleMessages(ByVal request As StagingMainUI.WsAzure.GetConsoleMessagesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetConsoleMessages
            Return MyBase.Channel.BeginGetConsoleMessages(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Flat Begin that fills SharedKey and OrgGuid just as the blocking overload does.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetConsoleMessages(ByVal SharedKey As String, ByVal OrgGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetConsoleMessagesRequest = New StagingMainUI.WsAzure.GetConsoleMessagesRequest()
            inValue.SharedKey = SharedKey
            inValue.OrgGuid = OrgGuid
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGetConsoleMessages(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Interface-bound End returning the whole GetConsoleMessages response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndGetConsoleMessages(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetConsoleMessagesResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetConsoleMessages
            Return MyBase.Channel.EndGetConsoleMessages(result)
        End Function
        
        ''' <summary>
        ''' Flat End that unwraps the ConsoleMessage array. The event-based path reaches it through
        ''' OnEndGetConsoleMessages.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetConsoleMessages(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.ConsoleMessage()
            Dim retVal As StagingMainUI.WsAzure.GetConsoleMessagesResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGetConsoleMessages(result)
            Return retVal.GetConsoleMessagesResult
        End Function
        
        ''' <summary>
        ''' Reads the key from slot 0 and OrgGuid from slot 1. Both are Strings, so swapping them in
        ''' GetConsoleMessagesAsync would not fail a cast but would send the values in the wrong
        ''' fields.
        ''' </summary>
        Private Function OnBeginGetConsoleMessages(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim OrgGuid As String = CType(inValues(1),String)
            Return Me.BeginGetConsoleMessages(SharedKey, OrgGuid, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The array initializer makes a one-element Object array whose single element is the whole
        ''' ConsoleMessage array. The messages are not spread across slots, so a result of three
        ''' messages still gives e.Results a length of 1.
        ''' </summary>
        Private Function OnEndGetConsoleMessages(ByVal result As System.IAsyncResult) As Object()
            Dim retVal() As StagingMainUI.WsAzure.ConsoleMessage = Me.EndGetConsoleMessages(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetConsoleMessagesCompleted with the wrapped result, error, cancel flag and user
        ''' state when the event has subscribers.
        ''' </summary>
        Private Sub OnGetConsoleMessagesCompleted(ByVal state As Object)
            If (Not (Me.GetConsoleMessagesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetConsoleMessagesCompleted(Me, New GetConsoleMessagesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without user state that forwards Nothing.
        ''' </summary>
        Public Overloads Sub GetConsoleMessagesAsync(ByVal SharedKey As String, ByVal OrgGuid As String)
            Me.GetConsoleMessagesAsync(SharedKey, OrgGuid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based fetch. It caches its three delegates on first use and reports the messages
        ''' or the failure through GetConsoleMessagesCompleted.
        ''' </summary>
        Public Overloads Sub GetConsoleMessagesAsync(ByVal SharedKey As String, ByVal OrgGuid As String, ByVal userState As Object)
            If (Me.onBeginGetConsoleMessagesDelegate Is Nothing) Then
                Me.onBeginGetConsoleMessagesDelegate = AddressOf Me.OnBeginGetConsoleMessages
            End If
            If (Me.onEndGetConsoleMessagesDelegate Is Nothing) Then
                Me.onEndGetConsoleMessagesDelegate = AddressOf Me.OnEndGetConsoleMessages
            End If
            If (Me.onGetConsoleMessagesCompletedDelegate Is Nothing) Then
                Me.onGetConsoleMessagesCompletedDelegate = AddressOf Me.OnGetConsoleMessagesCompleted
            End If
            ' Slot order, key then OrgGuid, must match OnBeginGetConsoleMessages.
            MyBase.InvokeAsync(Me.onBeginGetConsoleMessagesDelegate, New Object() {SharedKey, OrgGuid}, Me.onEndGetConsoleMessagesDelegate, Me.onGetConsoleMessagesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Interface implementation for GetAllConsolesGUID that forwards the request message to the
        ''' channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_GetAllConsolesGUID(ByVal request As StagingMainUI.WsAzure.GetAllConsolesGUIDRequest) As StagingMainUI.WsAzure.GetAllConsolesGUIDResponse Implements StagingMainUI.WsAzure.IWSMigration.GetAllConsolesGUID
            Return MyBase.Channel.GetAllConsolesGUID(request)
        End Function
        
        ''' <summary>
        ''' Blocking call that sends only the shared key and returns the String result carried by
        ''' the response.
        ''' </summary>
        Public Function GetAllConsolesGUID(ByVal SharedKey As String) As String
            Dim inValue As StagingMainUI.WsAzure.GetAllConsolesGUIDRequest = New StagingMainUI.WsAzure.GetAllConsolesGUIDRequest()
            inValue.SharedKey = SharedKey
            Dim retVal As StagingMainUI.WsAzure.GetAllConsolesGUIDResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).GetAllConsolesGUID(inValue)
            Return retVal.GetAllConsolesGUIDResult
        End Function
        
        ''' <summary>
        ''' Interface-bound Begin for GetAllConsolesGUID. It starts the channel call with the
        ''' prepared request and passes callback and asyncState through.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_BeginGetAllConsolesGUID(ByVal request As StagingMainUI.WsAzure.GetAllConsolesGUIDRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetAllConsolesGUID
            Return MyBase.Channel.BeginGetAllConsolesGUID(request, callback, asyncState)
        End Function
        
    End Class
    
End Namespace
