' Client-side proxy calls for a migration web service: generic writes, single-batch lookup, batch
' status updates, user status updates, batch lists by target organisation and migration console
' lists, plus the completion path for generic reads. Most operations come in layers. An interface
' implementation passes a request object straight to the WCF channel. A convenience overload packs
' loose arguments into that request and returns only the response's result field. Each has a
' Begin/End pair in both forms and an event-based Async form. The Async form drives
' ClientBase.InvokeAsync with three cached delegates: OnBegin unpacks an object array by index,
' OnEnd wraps the End result in a one-element array, and OnCompleted turns the
' InvokeAsyncCompletedEventArgs into the operation's typed completed event.
Namespace WsAzure

    Partial Public Class WSMigrationClient
        Inherits System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration)
        Implements StagingMainUI.WsAzure.IWSMigration

        ''' <summary>
        ''' Runs as the completion callback InvokeAsync gets from Generic_ReadOperationAsync.
        ''' ClientBase builds state as an InvokeAsyncCompletedEventArgs: Results holds the array
        ''' from the end delegate when the call succeeded, and Error holds the exception when it
        ''' failed. When no handler is attached, nothing is raised and state is never cast.
        ''' </summary>
        Private Sub OnGeneric_ReadOperationCompleted(ByVal state As Object)
            ' Generic_ReadOperationCompletedEvent is the backing field VB generates for the
            ' Generic_ReadOperationCompleted event, and it is Nothing while no handler is
            ' subscribed.
            If (Not (Me.Generic_ReadOperationCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed across one-for-one, so the
                ' userState given to Generic_ReadOperationAsync reaches the handler unchanged.
                RaiseEvent Generic_ReadOperationCompleted(Me, New Generic_ReadOperationCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Starts the read with Nothing as user state, so handlers cannot tell overlapping reads
        ''' started this way apart by UserState.
        ''' </summary>
        Public Overloads Sub Generic_ReadOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType)
            Me.Generic_ReadOperationAsync(SharedKey, Type, data, Nothing)
        End Sub

        ''' <summary>
        ''' Returns without waiting and reports through Generic_ReadOperationCompleted. InvokeAsync
        ''' captures the caller's synchronization context, so a call made on a UI thread has its
        ''' completed event raised back on that thread.
        ''' </summary>
        Public Overloads Sub Generic_ReadOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByVal userState As Object)
            ' Each delegate is created on the first call and kept in a field, so later reads on
            ' the same client instance reuse it instead of allocating a new one.
            If (Me.onBeginGeneric_ReadOperationDelegate Is Nothing) Then
                Me.onBeginGeneric_ReadOperationDelegate = AddressOf Me.OnBeginGeneric_ReadOperation
            End If
            If (Me.onEndGeneric_ReadOperationDelegate Is Nothing) Then
                Me.onEndGeneric_ReadOperationDelegate = AddressOf Me.OnEndGeneric_ReadOperation
            End If
            If (Me.onGeneric_ReadOperationCompletedDelegate Is Nothing) Then
                Me.onGeneric_ReadOperationCompletedDelegate = AddressOf Me.OnGeneric_ReadOperationCompleted
            End If
            ' The array order SharedKey, Type, data is what the begin delegate reads by position.
            ' The array returned by the end delegate becomes e.Results in
            ' OnGeneric_ReadOperationCompleted.
            Me.InvokeAsync(Me.onBeginGeneric_ReadOperationDelegate, New Object() {SharedKey, Type, data}, Me.onEndGeneric_ReadOperationDelegate, Me.onGeneric_ReadOperationCompletedDelegate, userState)
        End Sub

        ''' <summary>
        ''' Interface implementation that forwards a prebuilt request to the channel proxy held by
        ''' ClientBase. The loose-argument overload below reaches the service through this member.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function Generic_WriteOperation(ByVal request As StagingMainUI.WsAzure.Generic_WriteOperationRequest) As StagingMainUI.WsAzure.Generic_WriteOperationResponse Implements StagingMainUI.WsAzure.IWSMigration.Generic_WriteOperation
            Return MyBase.Channel.Generic_WriteOperation(request)
        End Function

        ''' <summary>
        ''' Synchronous write that blocks until the service replies. It copies the three arguments
        ''' into a new request, sends it through the interface member and returns only the Boolean
        ''' result field of the response.
        ''' </summary>
        Public Function Generic_WriteOperation(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType) As Boolean
            Dim inValue As StagingMainUI.WsAzure.Generic_WriteOperationRequest = New StagingMainUI.WsAzure.Generic_WriteOperationRequest()
            inValue.SharedKey = SharedKey
            inValue.Type = Type
            inValue.data = data
            ' Casting Me to IWSMigration binds the call to the interface member that takes a
            ' request object. Without the cast, the call would resolve among this class's own
            ' overloads by name.
            Dim retVal As StagingMainUI.WsAzure.Generic_WriteOperationResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).Generic_WriteOperation(inValue)
            Return retVal.Generic_WriteOperationResult
        End Function

        ''' <summary>
        ''' Raw asynchronous start that gives the request, callback and state directly to the
        ''' channel. The returned IAsyncResult must later be passed to an EndGeneric_WriteOperation
        ''' member to collect the response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGeneric_WriteOperation(ByVal request As StagingMainUI.WsAzure.Generic_WriteOperationRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGeneric_WriteOperation
            Return MyBase.Channel.BeginGeneric_WriteOperation(request, callback, asyncState)
        End Function

        ''' <summary>
        ''' Loose-argument Begin form that OnBeginGeneric_WriteOperation calls. It builds the same
        ''' request as the synchronous overload, and callback and asyncState pass through untouched
        ''' to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGeneric_WriteOperation(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.Generic_WriteOperationRequest = New StagingMainUI.WsAzure.Generic_WriteOperationRequest()
            inValue.SharedKey = SharedKey
            inValue.Type = Type
            inValue.data = data
            Return CType(Me, StagingMainUI.WsAzure.IWSMigration).BeginGeneric_WriteOperation(inValue, callback, asyncState)
        End Function

        ''' <summary>
        ''' Implements the interface's End member under a separate name. The public
        ''' EndGeneric_WriteOperation below also takes a single IAsyncResult, and VB overloads
        ''' cannot differ only by return type.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_EndGeneric_WriteOperation(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.Generic_WriteOperationResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGeneric_WriteOperation
            Return MyBase.Channel.EndGeneric_WriteOperation(result)
        End Function

        ''' <summary>
        ''' Completes a call started by either BeginGeneric_WriteOperation form and unwraps the
        ''' Boolean. Exceptions from the service call surface here when the WCF End operation
        ''' rethrows them, not from the Begin call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function EndGeneric_WriteOperation(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.Generic_WriteOperationResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).EndGeneric_WriteOperation(result)
            Return retVal.Generic_WriteOperationResult
        End Function

        ''' <summary>
        ''' Begin delegate for InvokeAsync. inValues is the array built in
        ''' Generic_WriteOperationAsync and is read purely by position, so reordering either side
        ''' swaps values or makes these casts fail.
        ''' </summary>
        Private Function OnBeginGeneric_WriteOperation(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0), String)
            Dim Type As String = CType(inValues(1), String)
            ' Index 2 must hold an array of the key/value type. A Nothing element passes through
            ' as Nothing, while an object of another type makes this CType throw
            ' InvalidCastException.
            Dim data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType = CType(inValues(2), StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType())
            Return Me.BeginGeneric_WriteOperation(SharedKey, Type, data, callback, asyncState)
        End Function

        ''' <summary>
        ''' End delegate for InvokeAsync. It calls the Boolean End overload and boxes the answer
        ''' into a one-element array, which ClientBase then exposes as Results in the completion
        ''' args.
        ''' </summary>
        Private Function OnEndGeneric_WriteOperation(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndGeneric_WriteOperation(result)
            ' For example, a write the service answers with True yields {True}, so Results(0) is
            ' True when OnGeneric_WriteOperationCompleted runs.
            Return New Object() {retVal}
        End Function

        ''' <summary>
        ''' Posted by InvokeAsync once the write has finished or failed.
        ''' Generic_WriteOperationCompleted is raised only when a handler is attached, and Results,
        ''' Error, Cancelled and UserState are copied from the ClientBase args.
        ''' </summary>
        Private Sub OnGeneric_WriteOperationCompleted(ByVal state As Object)
            ' The check reads the VB-generated backing field of the
            ' Generic_WriteOperationCompleted event, which stays Nothing until a handler is added.
            If (Not (Me.Generic_WriteOperationCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent Generic_WriteOperationCompleted(Me, New Generic_WriteOperationCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Starts the write with Nothing as user state.
        ''' </summary>
        Public Overloads Sub Generic_WriteOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType)
            Me.Generic_WriteOperationAsync(SharedKey, Type, data, Nothing)
        End Sub

        ''' <summary>
        ''' Event-based write that returns at once. The outcome arrives through
        ''' Generic_WriteOperationCompleted on the synchronization context captured when this method
        ''' was called.
        ''' </summary>
        Public Overloads Sub Generic_WriteOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByVal userState As Object)
            ' The begin, end and completion delegates are cached per client instance on the first
            ' call and reused by later writes.
            If (Me.onBeginGeneric_WriteOperationDelegate Is Nothing) Then
                Me.onBeginGeneric_WriteOperationDelegate = AddressOf Me.OnBeginGeneric_WriteOperation
            End If
            If (Me.onEndGeneric_WriteOperationDelegate Is Nothing) Then
                Me.onEndGeneric_WriteOperationDelegate = AddressOf Me.OnEndGeneric_WriteOperation
            End If
            If (Me.onGeneric_WriteOperationCompletedDelegate Is Nothing) Then
                Me.onGeneric_WriteOperationCompletedDelegate = AddressOf Me.OnGeneric_WriteOperationCompleted
            End If
            ' The arguments are packed as {SharedKey, Type, data}, the order
            ' OnBeginGeneric_WriteOperation reads at indexes 0, 1 and 2.
            Me.InvokeAsync(Me.onBeginGeneric_WriteOperationDelegate, New Object() {SharedKey, Type, data}, Me.onEndGeneric_WriteOperationDelegate, Me.onGeneric_WriteOperationCompletedDelegate, userState)
        End Sub

        ''' <summary>
        ''' Interface member that forwards the request object to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function GetMigrationBatch(ByVal request As StagingMainUI.WsAzure.GetMigrationBatchRequest) As StagingMainUI.WsAzure.GetMigrationBatchResponse Implements StagingMainUI.WsAzure.IWSMigration.GetMigrationBatch
            Return MyBase.Channel.GetMigrationBatch(request)
        End Function

        ''' <summary>
        ''' Blocking lookup of one batch that returns the MigrationBatchInfo carried in the
        ''' response. BatchGuid is passed as a plain string and is not parsed or checked here, so
        ''' its format is left to the service.
        ''' </summary>
        Public Function GetMigrationBatch(ByVal SharedKey As String, ByVal BatchGuid As String) As StagingMainUI.WsAzure.MigrationBatchInfo
            Dim inValue As StagingMainUI.WsAzure.GetMigrationBatchRequest = New StagingMainUI.WsAzure.GetMigrationBatchRequest()
            inValue.SharedKey = SharedKey
            inValue.BatchGuid = BatchGuid
            ' The cast makes the call go through the request-object interface member rather than
            ' back into this two-string overload.
            Dim retVal As StagingMainUI.WsAzure.GetMigrationBatchResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).GetMigrationBatch(inValue)
            Return retVal.GetMigrationBatchResult
        End Function

        ''' <summary>
        ''' Raw asynchronous start that hands the request straight to the channel; pair it with an
        ''' EndGetMigrationBatch member.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGetMigrationBatch(ByVal request As StagingMainUI.WsAzure.GetMigrationBatchRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetMigrationBatch
            Return MyBase.Channel.BeginGetMigrationBatch(request, callback, asyncState)
        End Function

        ''' <summary>
        ''' Loose-argument Begin form used by OnBeginGetMigrationBatch. It builds the same request
        ''' as the synchronous overload before starting the channel call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGetMigrationBatch(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetMigrationBatchRequest = New StagingMainUI.WsAzure.GetMigrationBatchRequest()
            inValue.SharedKey = SharedKey
            inValue.BatchGuid = BatchGuid
            Return CType(Me, StagingMainUI.WsAzure.IWSMigration).BeginGetMigrationBatch(inValue, callback, asyncState)
        End Function

        ''' <summary>
        ''' Renamed because EndGetMigrationBatch below also takes only an IAsyncResult and differs
        ''' just in return type, which VB cannot overload on.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_EndGetMigrationBatch(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetMigrationBatchResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetMigrationBatch
            Return MyBase.Channel.EndGetMigrationBatch(result)
        End Function

        ''' <summary>
        ''' Finishes a batch lookup and unwraps the MigrationBatchInfo. The IAsyncResult has to come
        ''' from a BeginGetMigrationBatch call on this client.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function EndGetMigrationBatch(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.MigrationBatchInfo
            Dim retVal As StagingMainUI.WsAzure.GetMigrationBatchResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).EndGetMigrationBatch(result)
            Return retVal.GetMigrationBatchResult
        End Function

        ''' <summary>
        ''' inValues(0) is SharedKey and inValues(1) is BatchGuid, matching the two-element array
        ''' built by GetMigrationBatchAsync.
        ''' </summary>
        Private Function OnBeginGetMigrationBatch(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0), String)
            Dim BatchGuid As String = CType(inValues(1), String)
            Return Me.BeginGetMigrationBatch(SharedKey, BatchGuid, callback, asyncState)
        End Function

        ''' <summary>
        ''' Whatever object the response carries, Nothing included, becomes Results(0) in the
        ''' completion args.
        ''' </summary>
        Private Function OnEndGetMigrationBatch(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As StagingMainUI.WsAzure.MigrationBatchInfo = Me.EndGetMigrationBatch(result)
            Return New Object() {retVal}
        End Function

        ''' <summary>
        ''' Raises GetMigrationBatchCompleted with the ClientBase results, error, cancel flag and
        ''' user state, and only when a handler is attached.
        ''' </summary>
        Private Sub OnGetMigrationBatchCompleted(ByVal state As Object)
            If (Not (Me.GetMigrationBatchCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetMigrationBatchCompleted(Me, New GetMigrationBatchCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Starts the lookup with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetMigrationBatchAsync(ByVal SharedKey As String, ByVal BatchGuid As String)
            Me.GetMigrationBatchAsync(SharedKey, BatchGuid, Nothing)
        End Sub

        ''' <summary>
        ''' Event-based batch lookup. The three delegates are created once per client instance and
        ''' reused, and InvokeAsync captures the synchronization context used to raise
        ''' GetMigrationBatchCompleted.
        ''' </summary>
        Public Overloads Sub GetMigrationBatchAsync(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal userState As Object)
            If (Me.onBeginGetMigrationBatchDelegate Is Nothing) Then
                Me.onBeginGetMigrationBatchDelegate = AddressOf Me.OnBeginGetMigrationBatch
            End If
            If (Me.onEndGetMigrationBatchDelegate Is Nothing) Then
                Me.onEndGetMigrationBatchDelegate = AddressOf Me.OnEndGetMigrationBatch
            End If
            If (Me.onGetMigrationBatchCompletedDelegate Is Nothing) Then
                Me.onGetMigrationBatchCompletedDelegate = AddressOf Me.OnGetMigrationBatchCompleted
            End If
            ' The two-element array {SharedKey, BatchGuid} must keep this order for
            ' OnBeginGetMigrationBatch.
            Me.InvokeAsync(Me.onBeginGetMigrationBatchDelegate, New Object() {SharedKey, BatchGuid}, Me.onEndGetMigrationBatchDelegate, Me.onGetMigrationBatchCompletedDelegate, userState)
        End Sub

        ''' <summary>
        ''' Interface member that forwards the prebuilt status-update request to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function UpdateMigrationBatchStats(ByVal request As StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest) As StagingMainUI.WsAzure.UpdateMigrationBatchStatsResponse Implements StagingMainUI.WsAzure.IWSMigration.UpdateMigrationBatchStats
            Return MyBase.Channel.UpdateMigrationBatchStats(request)
        End Function

        ''' <summary>
        ''' Blocking update that sends the key, the batch identifier and the new BatchStatus in one
        ''' request and returns the service's Boolean reply.
        ''' </summary>
        Public Function UpdateMigrationBatchStats(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As StagingMainUI.WsAzure.BatchStatus) As Boolean
            Dim inValue As StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest = New StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest()
            inValue.SharedKey = SharedKey
            inValue.BatchGuid = BatchGuid
            inValue.status = status
            Dim retVal As StagingMainUI.WsAzure.UpdateMigrationBatchStatsResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).UpdateMigrationBatchStats(inValue)
            Return retVal.UpdateMigrationBatchStatsResult
        End Function

        ''' <summary>
        ''' Raw asynchronous start for the status update; the result must be passed to an
        ''' EndUpdateMigrationBatchStats member.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginUpdateMigrationBatchStats(ByVal request As StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginUpdateMigrationBatchStats
            Return MyBase.Channel.BeginUpdateMigrationBatchStats(request, callback, asyncState)
        End Function

        ''' <summary>
        ''' Loose-argument Begin form that OnBeginUpdateMigrationBatchStats calls. It fills the same
        ''' three request fields as the synchronous overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginUpdateMigrationBatchStats(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As StagingMainUI.WsAzure.BatchStatus, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest = New StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest()
            inValue.SharedKey = SharedKey
            inValue.BatchGuid = BatchGuid
            inValue.status = status
            Return CType(Me, StagingMainUI.WsAzure.IWSMigration).BeginUpdateMigrationBatchStats(inValue, callback, asyncState)
        End Function

        ''' <summary>
        ''' Renamed so that the Boolean-returning EndUpdateMigrationBatchStats below can keep the
        ''' plain name with the same single IAsyncResult parameter.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_EndUpdateMigrationBatchStats(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.UpdateMigrationBatchStatsResponse Implements StagingMainUI.WsAzure.IWSMigration.EndUpdateMigrationBatchStats
            Return MyBase.Channel.EndUpdateMigrationBatchStats(result)
        End Function

        ''' <summary>
        ''' Completes either Begin form of the status update and returns only the Boolean result
        ''' field.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function EndUpdateMigrationBatchStats(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.UpdateMigrationBatchStatsResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).EndUpdateMigrationBatchStats(result)
            Return retVal.UpdateMigrationBatchStatsResult
        End Function

        ''' <summary>
        ''' Reads three positional values (0 SharedKey, 1 BatchGuid, 2 status) in the order
        ''' UpdateMigrationBatchStatsAsync packs them.
        ''' </summary>
        Private Function OnBeginUpdateMigrationBatchStats(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0), String)
            Dim BatchGuid As String = CType(inValues(1), String)
            ' status travels inside the Object array, and this CType converts it back to
            ' BatchStatus before the call.
            Dim status As StagingMainUI.WsAzure.BatchStatus = CType(inValues(2), StagingMainUI.WsAzure.BatchStatus)
            Return Me.BeginUpdateMigrationBatchStats(SharedKey, BatchGuid, status, callback, asyncState)
        End Function

        ''' <summary>
        ''' Boxes the Boolean reply into the one-element array that ClientBase hands on as Results.
        ''' </summary>
        Private Function OnEndUpdateMigrationBatchStats(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndUpdateMigrationBatchStats(result)
            Return New Object() {retVal}
        End Function

        ''' <summary>
        ''' Raises UpdateMigrationBatchStatsCompleted only when a handler is attached, copying
        ''' results, error, cancel flag and user state across.
        ''' </summary>
        Private Sub OnUpdateMigrationBatchStatsCompleted(ByVal state As Object)
            If (Not (Me.UpdateMigrationBatchStatsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateMigrationBatchStatsCompleted(Me, New UpdateMigrationBatchStatsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Starts the update with Nothing as user state.
        ''' </summary>
        Public Overloads Sub UpdateMigrationBatchStatsAsync(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As StagingMainUI.WsAzure.BatchStatus)
            Me.UpdateMigrationBatchStatsAsync(SharedKey, BatchGuid, status, Nothing)
        End Sub

        ''' <summary>
        ''' Event-based status update that returns immediately. The three delegates are cached on
        ''' first use, and the outcome arrives through UpdateMigrationBatchStatsCompleted.
        ''' </summary>
        Public Overloads Sub UpdateMigrationBatchStatsAsync(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As StagingMainUI.WsAzure.BatchStatus, ByVal userState As Object)
            If (Me.onBeginUpdateMigrationBatchStatsDelegate Is Nothing) Then
                Me.onBeginUpdateMigrationBatchStatsDelegate = AddressOf Me.OnBeginUpdateMigrationBatchStats
            End If
            If (Me.onEndUpdateMigrationBatchStatsDelegate Is Nothing) Then
                Me.onEndUpdateMigrationBatchStatsDelegate = AddressOf Me.OnEndUpdateMigrationBatchStats
            End If
            If (Me.onUpdateMigrationBatchStatsCompletedDelegate Is Nothing) Then
                Me.onUpdateMigrationBatchStatsCompletedDelegate = AddressOf Me.OnUpdateMigrationBatchStatsCompleted
            End If
            ' The array order {SharedKey, BatchGuid, status} matches indexes 0 to 2 in
            ' OnBeginUpdateMigrationBatchStats.
            Me.InvokeAsync(Me.onBeginUpdateMigrationBatchStatsDelegate, New Object() {SharedKey, BatchGuid, status}, Me.onEndUpdateMigrationBatchStatsDelegate, Me.onUpdateMigrationBatchStatsCompletedDelegate, userState)
        End Sub

        ''' <summary>
        ''' Interface member that forwards the user-status request to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function UpdateUserStatus(ByVal request As StagingMainUI.WsAzure.UpdateUserStatusRequest) As StagingMainUI.WsAzure.UpdateUserStatusResponse Implements StagingMainUI.WsAzure.IWSMigration.UpdateUserStatus
            Return MyBase.Channel.UpdateUserStatus(request)
        End Function

        ''' <summary>
        ''' Blocking call that sends a whole UserStatus object together with the key and returns the
        ''' Boolean result field of the response.
        ''' </summary>
        Public Function UpdateUserStatus(ByVal SharedKey As String, ByVal User As StagingMainUI.WsAzure.UserStatus) As Boolean
            Dim inValue As StagingMainUI.WsAzure.UpdateUserStatusRequest = New StagingMainUI.WsAzure.UpdateUserStatusRequest()
            inValue.SharedKey = SharedKey
            inValue.User = User
            Dim retVal As StagingMainUI.WsAzure.UpdateUserStatusResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).UpdateUserStatus(inValue)
            Return retVal.UpdateUserStatusResult
        End Function

        ''' <summary>
        ''' Raw asynchronous start for the user-status update; pair the result with an
        ''' EndUpdateUserStatus member.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginUpdateUserStatus(ByVal request As StagingMainUI.WsAzure.UpdateUserStatusRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginUpdateUserStatus
            Return MyBase.Channel.BeginUpdateUserStatus(request, callback, asyncState)
        End Function

        ''' <summary>
        ''' Loose-argument Begin form that OnBeginUpdateUserStatus calls. It builds the same
        ''' two-field request as the synchronous overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginUpdateUserStatus(ByVal SharedKey As String, ByVal User As StagingMainUI.WsAzure.UserStatus, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.UpdateUserStatusRequest = New StagingMainUI.WsAzure.UpdateUserStatusRequest()
            inValue.SharedKey = SharedKey
            inValue.User = User
            Return CType(Me, StagingMainUI.WsAzure.IWSMigration).BeginUpdateUserStatus(inValue, callback, asyncState)
        End Function

        ''' <summary>
        ''' Renamed so that the Boolean-returning EndUpdateUserStatus below can use the plain name
        ''' with the same IAsyncResult parameter.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_EndUpdateUserStatus(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.UpdateUserStatusResponse Implements StagingMainUI.WsAzure.IWSMigration.EndUpdateUserStatus
            Return MyBase.Channel.EndUpdateUserStatus(result)
        End Function

        ''' <summary>
        ''' Finishes a user-status update started by either Begin form and unwraps the Boolean.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function EndUpdateUserStatus(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.UpdateUserStatusResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).EndUpdateUserStatus(result)
            Return retVal.UpdateUserStatusResult
        End Function

        ''' <summary>
        ''' Expects a two-element array: SharedKey at index 0 and the UserStatus object at index 1.
        ''' </summary>
        Private Function OnBeginUpdateUserStatus(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0), String)
            Dim User As StagingMainUI.WsAzure.UserStatus = CType(inValues(1), StagingMainUI.WsAzure.UserStatus)
            Return Me.BeginUpdateUserStatus(SharedKey, User, callback, asyncState)
        End Function

        ''' <summary>
        ''' Wraps the Boolean answer into the single-element Results array.
        ''' </summary>
        Private Function OnEndUpdateUserStatus(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndUpdateUserStatus(result)
            Return New Object() {retVal}
        End Function

        ''' <summary>
        ''' Raises UpdateUserStatusCompleted when a handler is attached; otherwise the completion
        ''' state is ignored.
        ''' </summary>
        Private Sub OnUpdateUserStatusCompleted(ByVal state As Object)
            If (Not (Me.UpdateUserStatusCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateUserStatusCompleted(Me, New UpdateUserStatusCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Starts the update with Nothing as user state.
        ''' </summary>
        Public Overloads Sub UpdateUserStatusAsync(ByVal SharedKey As String, ByVal User As StagingMainUI.WsAzure.UserStatus)
            Me.UpdateUserStatusAsync(SharedKey, User, Nothing)
        End Sub

        ''' <summary>
        ''' Event-based user-status update. The delegates are created on the first call and reused,
        ''' and the completed event is raised on the synchronization context captured here.
        ''' </summary>
        Public Overloads Sub UpdateUserStatusAsync(ByVal SharedKey As String, ByVal User As StagingMainUI.WsAzure.UserStatus, ByVal userState As Object)
            If (Me.onBeginUpdateUserStatusDelegate Is Nothing) Then
                Me.onBeginUpdateUserStatusDelegate = AddressOf Me.OnBeginUpdateUserStatus
            End If
            If (Me.onEndUpdateUserStatusDelegate Is Nothing) Then
                Me.onEndUpdateUserStatusDelegate = AddressOf Me.OnEndUpdateUserStatus
            End If
            If (Me.onUpdateUserStatusCompletedDelegate Is Nothing) Then
                Me.onUpdateUserStatusCompletedDelegate = AddressOf Me.OnUpdateUserStatusCompleted
            End If
            ' {SharedKey, User} is the order OnBeginUpdateUserStatus reads back by index.
            Me.InvokeAsync(Me.onBeginUpdateUserStatusDelegate, New Object() {SharedKey, User}, Me.onEndUpdateUserStatusDelegate, Me.onUpdateUserStatusCompletedDelegate, userState)
        End Sub

        ''' <summary>
        ''' Interface member that forwards the target-organisation request to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function GetBatchesByTargetOrg(ByVal request As StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest) As StagingMainUI.WsAzure.GetBatchesByTargetOrgResponse Implements StagingMainUI.WsAzure.IWSMigration.GetBatchesByTargetOrg
            Return MyBase.Channel.GetBatchesByTargetOrg(request)
        End Function

        ''' <summary>
        ''' Blocking call that returns the SQLBatchData for one target organisation. TargetOrgGuid
        ''' is sent as a string exactly as given, with no format check.
        ''' </summary>
        Public Function GetBatchesByTargetOrg(ByVal SharedKey As String, ByVal TargetOrgGuid As String) As StagingMainUI.WsAzure.SQLBatchData
            Dim inValue As StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest = New StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest()
            inValue.SharedKey = SharedKey
            inValue.TargetOrgGuid = TargetOrgGuid
            Dim retVal As StagingMainUI.WsAzure.GetBatchesByTargetOrgResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).GetBatchesByTargetOrg(inValue)
            Return retVal.GetBatchesByTargetOrgResult
        End Function

        ''' <summary>
        ''' Raw asynchronous start; the IAsyncResult must go to an EndGetBatchesByTargetOrg member.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGetBatchesByTargetOrg(ByVal request As StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetBatchesByTargetOrg
            Return MyBase.Channel.BeginGetBatchesByTargetOrg(request, callback, asyncState)
        End Function

        ''' <summary>
        ''' Loose-argument Begin form used by OnBeginGetBatchesByTargetOrg. It builds the same
        ''' request as the synchronous overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGetBatchesByTargetOrg(ByVal SharedKey As String, ByVal TargetOrgGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest = New StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest()
            inValue.SharedKey = SharedKey
            inValue.TargetOrgGuid = TargetOrgGuid
            Return CType(Me, StagingMainUI.WsAzure.IWSMigration).BeginGetBatchesByTargetOrg(inValue, callback, asyncState)
        End Function

        ''' <summary>
        ''' Renamed because EndGetBatchesByTargetOrg below has the same single IAsyncResult
        ''' parameter and differs only in return type.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_EndGetBatchesByTargetOrg(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetBatchesByTargetOrgResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetBatchesByTargetOrg
            Return MyBase.Channel.EndGetBatchesByTargetOrg(result)
        End Function

        ''' <summary>
        ''' Completes either Begin form and unwraps the SQLBatchData from the response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function EndGetBatchesByTargetOrg(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SQLBatchData
            Dim retVal As StagingMainUI.WsAzure.GetBatchesByTargetOrgResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).EndGetBatchesByTargetOrg(result)
            Return retVal.GetBatchesByTargetOrgResult
        End Function

        ''' <summary>
        ''' inValues(0) is SharedKey and inValues(1) is TargetOrgGuid, as packed by
        ''' GetBatchesByTargetOrgAsync.
        ''' </summary>
        Private Function OnBeginGetBatchesByTargetOrg(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0), String)
            Dim TargetOrgGuid As String = CType(inValues(1), String)
            Return Me.BeginGetBatchesByTargetOrg(SharedKey, TargetOrgGuid, callback, asyncState)
        End Function

        ''' <summary>
        ''' Places the SQLBatchData, Nothing included, into the one-element Results array.
        ''' </summary>
        Private Function OnEndGetBatchesByTargetOrg(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As StagingMainUI.WsAzure.SQLBatchData = Me.EndGetBatchesByTargetOrg(result)
            Return New Object() {retVal}
        End Function

        ''' <summary>
        ''' Raises GetBatchesByTargetOrgCompleted only when a handler is attached, copying results,
        ''' error, cancel flag and user state from the ClientBase args.
        ''' </summary>
        Private Sub OnGetBatchesByTargetOrgCompleted(ByVal state As Object)
            If (Not (Me.GetBatchesByTargetOrgCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetBatchesByTargetOrgCompleted(Me, New GetBatchesByTargetOrgCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Starts the query with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetBatchesByTargetOrgAsync(ByVal SharedKey As String, ByVal TargetOrgGuid As String)
            Me.GetBatchesByTargetOrgAsync(SharedKey, TargetOrgGuid, Nothing)
        End Sub

        ''' <summary>
        ''' Event-based batch list query. The three delegates are cached per client instance, and
        ''' InvokeAsync captures the synchronization context used to raise the completed event.
        ''' </summary>
        Public Overloads Sub GetBatchesByTargetOrgAsync(ByVal SharedKey As String, ByVal TargetOrgGuid As String, ByVal userState As Object)
            If (Me.onBeginGetBatchesByTargetOrgDelegate Is Nothing) Then
                Me.onBeginGetBatchesByTargetOrgDelegate = AddressOf Me.OnBeginGetBatchesByTargetOrg
            End If
            If (Me.onEndGetBatchesByTargetOrgDelegate Is Nothing) Then
                Me.onEndGetBatchesByTargetOrgDelegate = AddressOf Me.OnEndGetBatchesByTargetOrg
            End If
            If (Me.onGetBatchesByTargetOrgCompletedDelegate Is Nothing) Then
                Me.onGetBatchesByTargetOrgCompletedDelegate = AddressOf Me.OnGetBatchesByTargetOrgCompleted
            End If
            ' The argument order {SharedKey, TargetOrgGuid} must match
            ' OnBeginGetBatchesByTargetOrg.
            Me.InvokeAsync(Me.onBeginGetBatchesByTargetOrgDelegate, New Object() {SharedKey, TargetOrgGuid}, Me.onEndGetBatchesByTargetOrgDelegate, Me.onGetBatchesByTargetOrgCompletedDelegate, userState)
        End Sub

        ''' <summary>
        ''' Implements the interface member under a separate name. Callers therefore reach the
        ''' request-object form only through an IWSMigration reference, which is what the
        ''' one-argument GetAllMigrationConsoles below uses.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_GetAllMigrationConsoles(ByVal request As StagingMainUI.WsAzure.GetAllMigrationConsolesRequest) As StagingMainUI.WsAzure.GetAllMigrationConsolesResponse Implements StagingMainUI.WsAzure.IWSMigration.GetAllMigrationConsoles
            Return MyBase.Channel.GetAllMigrationConsoles(request)
        End Function

        ''' <summary>
        ''' Blocking call that needs only the key and returns the SQLMigrationConsoles found in the
        ''' response.
        ''' </summary>
        Public Function GetAllMigrationConsoles(ByVal SharedKey As String) As StagingMainUI.WsAzure.SQLMigrationConsoles
            Dim inValue As StagingMainUI.WsAzure.GetAllMigrationConsolesRequest = New StagingMainUI.WsAzure.GetAllMigrationConsolesRequest()
            inValue.SharedKey = SharedKey
            Dim retVal As StagingMainUI.WsAzure.GetAllMigrationConsolesResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).GetAllMigrationConsoles(inValue)
            Return retVal.GetAllMigrationConsolesResult
        End Function

        ''' <summary>
        ''' Interface Begin member, also renamed, so BeginGetAllMigrationConsoles below reaches it
        ''' through the IWSMigration cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_BeginGetAllMigrationConsoles(ByVal request As StagingMainUI.WsAzure.GetAllMigrationConsolesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGetAllMigrationConsoles
            Return MyBase.Channel.BeginGetAllMigrationConsoles(request, callback, asyncState)
        End Function

        ''' <summary>
        ''' Loose-argument Begin form: it wraps the key in a request and starts the channel call
        ''' with the caller's callback and state.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function BeginGetAllMigrationConsoles(ByVal SharedKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.GetAllMigrationConsolesRequest = New StagingMainUI.WsAzure.GetAllMigrationConsolesRequest()
            inValue.SharedKey = SharedKey
            Return CType(Me, StagingMainUI.WsAzure.IWSMigration).BeginGetAllMigrationConsoles(inValue, callback, asyncState)
        End Function

        ''' <summary>
        ''' Renamed so the plain EndGetAllMigrationConsoles below can return the unwrapped
        ''' SQLMigrationConsoles with the same IAsyncResult parameter.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function WsAzure_IWSMigration_EndGetAllMigrationConsoles(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetAllMigrationConsolesResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGetAllMigrationConsoles
            Return MyBase.Channel.EndGetAllMigrationConsoles(result)
        End Function

        ''' <summary>
        ''' Finishes a console-list call started by either Begin form and returns only the result
        ''' field of the response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function EndGetAllMigrationConsoles(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SQLMigrationConsoles
            Dim retVal As StagingMainUI.WsAzure.GetAllMigrationConsolesResponse = CType(Me, StagingMainUI.WsAzure.IWSMigration).EndGetAllMigrationConsoles(result)
            Return retVal.GetAllMigrationConsolesResult
        End Function

    End Class

End Namespace
