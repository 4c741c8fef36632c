' Wraps the IWSMigration service contract in a WCF client so callers can save console, metrics,
' organisation and migration batch data, and run a generic read, by passing plain arguments
' instead of request messages. Each operation is layered: contract methods hand a request message
' straight to MyBase.Channel, convenience overloads build that message from a SharedKey plus a
' payload and unwrap the Boolean result, and Begin/End pairs do the same through the IAsyncResult
' pattern. The *Async methods feed ClientBase.InvokeAsync three cached delegates: one unpacks an
' Object array into a Begin call, one turns the End result into an Object array, and one raises
' the matching Completed event. Positions in those Object arrays are a contract between each Async
' method and its OnBegin and OnEnd helpers, so both sides must change together.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.ServiceModel

Namespace WsAzure
    
    Partial Public Class WSMigrationClient
        Inherits System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration)
        Implements StagingMainUI.WsAzure.IWSMigration
        
        ''' <summary>
        ''' Handlers get the plain AsyncCompletedEventArgs, so only Error, Cancelled and UserState
        ''' reach them; this event carries no typed result property.
        ''' </summary>
        Public Event DeleteRequestInLDAP365InstanceQueueCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)
        
        ''' <summary>
        ''' Contract implementation that passes the whole request message to the channel proxy and
        ''' returns the response message unchanged. The Advanced marking lets editors that honour
        ''' the attribute hide it, leaving the flattened overload below as the visible entry point.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveConsoleData(ByVal request As StagingMainUI.WsAzure.SaveConsoleDataRequest) As StagingMainUI.WsAzure.SaveConsoleDataResponse Implements StagingMainUI.WsAzure.IWSMigration.SaveConsoleData
            Return MyBase.Channel.SaveConsoleData(request)
        End Function
        
        ''' <summary>
        ''' Packs SharedKey and Console into a new SaveConsoleDataRequest, sends it synchronously
        ''' and returns only SaveConsoleDataResult. Service faults and communication failures come
        ''' back as exceptions thrown from the channel, not as a False result.
        ''' </summary>
        Public Function SaveConsoleData(ByVal SharedKey As String, ByVal Console As StagingMainUI.WsAzure.ConsoleHost) As Boolean
            Dim inValue As StagingMainUI.WsAzure.SaveConsoleDataRequest = New StagingMainUI.WsAzure.SaveConsoleDataRequest()
            inValue.SharedKey = SharedKey
            inValue.Console = Console
            ' Casting to the interface routes the call through the Implements mapping into the
            ' request-message method above, which is the single place that touches the channel for
            ' this operation.
            Dim retVal As StagingMainUI.WsAzure.SaveConsoleDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).SaveConsoleData(inValue)
            Return retVal.SaveConsoleDataResult
        End Function
        
        ''' <summary>
        ''' Starts the call without blocking. The returned IAsyncResult must later be handed to one
        ''' of the EndSaveConsoleData methods, and callback, if given, runs when the reply or an
        ''' error arrives.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveConsoleData(ByVal request As StagingMainUI.WsAzure.SaveConsoleDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSaveConsoleData
            Return MyBase.Channel.BeginSaveConsoleData(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Builds the same request as the synchronous overload, so SharedKey and Console are read
        ''' when the call starts, not when it completes.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveConsoleData(ByVal SharedKey As String, ByVal Console As StagingMainUI.WsAzure.ConsoleHost, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SaveConsoleDataRequest = New StagingMainUI.WsAzure.SaveConsoleDataRequest()
            inValue.SharedKey = SharedKey
            inValue.Console = Console
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSaveConsoleData(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Named differently from EndSaveConsoleData because its parameter list matches the Boolean
        ''' End overload below, and Visual Basic cannot overload on return type alone; the
        ''' Implements clause still binds it to the contract's EndSaveConsoleData.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSaveConsoleData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveConsoleDataResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSaveConsoleData
            Return MyBase.Channel.EndSaveConsoleData(result)
        End Function
        
        ''' <summary>
        ''' Completes a call started by either BeginSaveConsoleData overload and unwraps the
        ''' Boolean. Any exception from the service surfaces here rather than in Begin.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndSaveConsoleData(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.SaveConsoleDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSaveConsoleData(result)
            Return retVal.SaveConsoleDataResult
        End Function
        
        ''' <summary>
        ''' Adapter for InvokeAsync: inValues is the array built in SaveConsoleDataAsync, so index 0
        ''' must hold the SharedKey string and index 1 the ConsoleHost. With Option Strict On these
        ''' CType conversions throw InvalidCastException if the order is swapped, for example a
        ''' ConsoleHost at index 0.
        ''' </summary>
        Private Function OnBeginSaveConsoleData(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Console As StagingMainUI.WsAzure.ConsoleHost = CType(inValues(1),StagingMainUI.WsAzure.ConsoleHost)
            Return Me.BeginSaveConsoleData(SharedKey, Console, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Boolean in a one-element array because InvokeAsync moves results as Object();
        ''' a True reply becomes {True}, which reaches the Completed handler as e.Results.
        ''' </summary>
        Private Function OnEndSaveConsoleData(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndSaveConsoleData(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Runs as the completion callback of InvokeAsync, which posts it through the
        ''' synchronisation context captured when the call began, so when started from a UI thread
        ''' the handlers run on that thread.
        ''' </summary>
        Private Sub OnSaveConsoleDataCompleted(ByVal state As Object)
            ' SaveConsoleDataCompletedEvent is the backing field Visual Basic generates for the
            ' SaveConsoleDataCompleted event and is Nothing when no handler is attached. In that
            ' case the result and any error are dropped, and the cast and argument allocation
            ' below are skipped.
            If (Not (Me.SaveConsoleDataCompletedEvent) Is Nothing) Then
                ' state is the InvokeAsyncCompletedEventArgs that ClientBase built after running
                ' the End adapter; an exception thrown there is carried in e.Error instead of
                ' being rethrown on this thread.
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SaveConsoleDataCompleted(Me, New StagingMainUI.WsAzure.SaveConsoleDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shorthand that passes Nothing as userState, so concurrent calls made this way all report
        ''' the same Nothing UserState and cannot be told apart in the handler.
        ''' </summary>
        Public Overloads Sub SaveConsoleDataAsync(ByVal SharedKey As String, ByVal Console As StagingMainUI.WsAzure.ConsoleHost)
            Me.SaveConsoleDataAsync(SharedKey, Console, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; the outcome arrives only through SaveConsoleDataCompleted, with
        ''' userState handed back unchanged as e.UserState.
        ''' </summary>
        Public Overloads Sub SaveConsoleDataAsync(ByVal SharedKey As String, ByVal Console As StagingMainUI.WsAzure.ConsoleHost, ByVal userState As Object)
            ' The three delegates are created on first use and kept in fields, so later calls
            ' reuse the same instances instead of allocating new ones.
            If (Me.onBeginSaveConsoleDataDelegate Is Nothing) Then
                Me.onBeginSaveConsoleDataDelegate = AddressOf Me.OnBeginSaveConsoleData
            End If
            If (Me.onEndSaveConsoleDataDelegate Is Nothing) Then
                Me.onEndSaveConsoleDataDelegate = AddressOf Me.OnEndSaveConsoleData
            End If
            If (Me.onSaveConsoleDataCompletedDelegate Is Nothing) Then
                Me.onSaveConsoleDataCompletedDelegate = AddressOf Me.OnSaveConsoleDataCompleted
            End If
            ' The array order here, SharedKey then Console, is exactly what OnBeginSaveConsoleData
            ' reads by index.
            MyBase.InvokeAsync(Me.onBeginSaveConsoleDataDelegate, New Object() {SharedKey, Console}, Me.onEndSaveConsoleDataDelegate, Me.onSaveConsoleDataCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Same layered shape as the console operation, carrying a MetricsData payload; this
        ''' contract method sends the request message as given.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveMetricsData(ByVal request As StagingMainUI.WsAzure.SaveMetricsDataRequest) As StagingMainUI.WsAzure.SaveMetricsDataResponse Implements StagingMainUI.WsAzure.IWSMigration.SaveMetricsData
            Return MyBase.Channel.SaveMetricsData(request)
        End Function
        
        ''' <summary>
        ''' Fills SharedKey and Metrics on a new request and returns SaveMetricsDataResult. A
        ''' Nothing Metrics is passed along without any check, leaving it to serialization and the
        ''' service.
        ''' </summary>
        Public Function SaveMetricsData(ByVal SharedKey As String, ByVal Metrics As StagingMainUI.WsAzure.MetricsData) As Boolean
            Dim inValue As StagingMainUI.WsAzure.SaveMetricsDataRequest = New StagingMainUI.WsAzure.SaveMetricsDataRequest()
            inValue.SharedKey = SharedKey
            inValue.Metrics = Metrics
            Dim retVal As StagingMainUI.WsAzure.SaveMetricsDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).SaveMetricsData(inValue)
            Return retVal.SaveMetricsDataResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveMetricsData(ByVal request As StagingMainUI.WsAzure.SaveMetricsDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSaveMetricsData
            Return MyBase.Channel.BeginSaveMetricsData(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pair with EndSaveMetricsData to receive the unwrapped Boolean, or with the contract End
        ''' method to receive the full response message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveMetricsData(ByVal SharedKey As String, ByVal Metrics As StagingMainUI.WsAzure.MetricsData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SaveMetricsDataRequest = New StagingMainUI.WsAzure.SaveMetricsDataRequest()
            inValue.SharedKey = SharedKey
            inValue.Metrics = Metrics
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSaveMetricsData(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Renamed for the same reason as the console End method: its signature would clash with
        ''' the Boolean EndSaveMetricsData.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSaveMetricsData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveMetricsDataResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSaveMetricsData
            Return MyBase.Channel.EndSaveMetricsData(result)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndSaveMetricsData(ByVal result As System.IAsyncResult) As Boolean
            ' Goes through the interface so the result comes from the renamed contract method,
            ' then discards the response apart from its Boolean.
            Dim retVal As StagingMainUI.WsAzure.SaveMetricsDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSaveMetricsData(result)
            Return retVal.SaveMetricsDataResult
        End Function
        
        ''' <summary>
        ''' Reads index 0 as the key and index 1 as MetricsData, matching the array built in
        ''' SaveMetricsDataAsync.
        ''' </summary>
        Private Function OnBeginSaveMetricsData(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Metrics As StagingMainUI.WsAzure.MetricsData = CType(inValues(1),StagingMainUI.WsAzure.MetricsData)
            Return Me.BeginSaveMetricsData(SharedKey, Metrics, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' A False reply becomes {False}; slot 0 is the only position the completed arguments
        ''' receive for this operation.
        ''' </summary>
        Private Function OnEndSaveMetricsData(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndSaveMetricsData(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raised only when a handler is attached; handlers receive Error and Cancelled alongside
        ''' the results and the caller's userState.
        ''' </summary>
        Private Sub OnSaveMetricsDataCompleted(ByVal state As Object)
            If (Not (Me.SaveMetricsDataCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SaveMetricsDataCompleted(Me, New StagingMainUI.WsAzure.SaveMetricsDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub SaveMetricsDataAsync(ByVal SharedKey As String, ByVal Metrics As StagingMainUI.WsAzure.MetricsData)
            Me.SaveMetricsDataAsync(SharedKey, Metrics, Nothing)
        End Sub
        
        ''' <summary>
        ''' These cached delegates belong to the metrics operation alone, so each operation's
        ''' callbacks stay bound to its own OnBegin, OnEnd and Completed trio.
        ''' </summary>
        Public Overloads Sub SaveMetricsDataAsync(ByVal SharedKey As String, ByVal Metrics As StagingMainUI.WsAzure.MetricsData, ByVal userState As Object)
            If (Me.onBeginSaveMetricsDataDelegate Is Nothing) Then
                Me.onBeginSaveMetricsDataDelegate = AddressOf Me.OnBeginSaveMetricsData
            End If
            If (Me.onEndSaveMetricsDataDelegate Is Nothing) Then
                Me.onEndSaveMetricsDataDelegate = AddressOf Me.OnEndSaveMetricsData
            End If
            If (Me.onSaveMetricsDataCompletedDelegate Is Nothing) Then
                Me.onSaveMetricsDataCompletedDelegate = AddressOf Me.OnSaveMetricsDataCompleted
            End If
            ' Nothing here waits for the reply; several calls can be in flight at once, each
            ' identified in the handler only by its userState.
            MyBase.InvokeAsync(Me.onBeginSaveMetricsDataDelegate, New Object() {SharedKey, Metrics}, Me.onEndSaveMetricsDataDelegate, Me.onSaveMetricsDataCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Contract method for the two-field organisation save; SaveExchangeOrgData1 is a separate
        ''' operation with its own request and response types that also carries a ConsoleGUID.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveExchangeOrgData(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgDataRequest) As StagingMainUI.WsAzure.SaveExchangeOrgDataResponse Implements StagingMainUI.WsAzure.IWSMigration.SaveExchangeOrgData
            Return MyBase.Channel.SaveExchangeOrgData(request)
        End Function
        
        ''' <summary>
        ''' Sends SharedKey and OrgInfo with no console identifier and returns
        ''' SaveExchangeOrgDataResult.
        ''' </summary>
        Public Function SaveExchangeOrgData(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo) As Boolean
            Dim inValue As StagingMainUI.WsAzure.SaveExchangeOrgDataRequest = New StagingMainUI.WsAzure.SaveExchangeOrgDataRequest()
            inValue.SharedKey = SharedKey
            inValue.OrgInfo = OrgInfo
            Dim retVal As StagingMainUI.WsAzure.SaveExchangeOrgDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).SaveExchangeOrgData(inValue)
            Return retVal.SaveExchangeOrgDataResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveExchangeOrgData(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSaveExchangeOrgData
            Return MyBase.Channel.BeginSaveExchangeOrgData(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Captures the key and organisation info into the request now; the Boolean comes from
        ''' EndSaveExchangeOrgData once the call finishes.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveExchangeOrgData(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SaveExchangeOrgDataRequest = New StagingMainUI.WsAzure.SaveExchangeOrgDataRequest()
            inValue.SharedKey = SharedKey
            inValue.OrgInfo = OrgInfo
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSaveExchangeOrgData(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Distinct name avoids a signature clash with the Boolean EndSaveExchangeOrgData, as with
        ''' the other save operations.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSaveExchangeOrgData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveExchangeOrgDataResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSaveExchangeOrgData
            Return MyBase.Channel.EndSaveExchangeOrgData(result)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndSaveExchangeOrgData(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.SaveExchangeOrgDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSaveExchangeOrgData(result)
            Return retVal.SaveExchangeOrgDataResult
        End Function
        
        ''' <summary>
        ''' Index 0 is the key and index 1 the ExchangeOrgInfo, in the order
        ''' SaveExchangeOrgDataAsync packs them.
        ''' </summary>
        Private Function OnBeginSaveExchangeOrgData(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo = CType(inValues(1),StagingMainUI.WsAzure.ExchangeOrgInfo)
            Return Me.BeginSaveExchangeOrgData(SharedKey, OrgInfo, callback, asyncState)
        End Function
        
        Private Function OnEndSaveExchangeOrgData(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndSaveExchangeOrgData(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Converts ClientBase's generic completion arguments into the operation's own
        ''' SaveExchangeOrgDataCompletedEventArgs before raising the event.
        ''' </summary>
        Private Sub OnSaveExchangeOrgDataCompleted(ByVal state As Object)
            If (Not (Me.SaveExchangeOrgDataCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SaveExchangeOrgDataCompleted(Me, New StagingMainUI.WsAzure.SaveExchangeOrgDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub SaveExchangeOrgDataAsync(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo)
            Me.SaveExchangeOrgDataAsync(SharedKey, OrgInfo, Nothing)
        End Sub
        
        Public Overloads Sub SaveExchangeOrgDataAsync(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo, ByVal userState As Object)
            If (Me.onBeginSaveExchangeOrgDataDelegate Is Nothing) Then
                Me.onBeginSaveExchangeOrgDataDelegate = AddressOf Me.OnBeginSaveExchangeOrgData
            End If
            If (Me.onEndSaveExchangeOrgDataDelegate Is Nothing) Then
                Me.onEndSaveExchangeOrgDataDelegate = AddressOf Me.OnEndSaveExchangeOrgData
            End If
            If (Me.onSaveExchangeOrgDataCompletedDelegate Is Nothing) Then
                Me.onSaveExchangeOrgDataCompletedDelegate = AddressOf Me.OnSaveExchangeOrgDataCompleted
            End If
            ' Two-slot array: a caller of this method cannot supply a ConsoleGUID, which only the
            ' SaveExchangeOrgData1 path sends.
            MyBase.InvokeAsync(Me.onBeginSaveExchangeOrgDataDelegate, New Object() {SharedKey, OrgInfo}, Me.onEndSaveExchangeOrgDataDelegate, Me.onSaveExchangeOrgDataCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Contract method for the three-field variant: besides SharedKey and OrgInfo, its request
        ''' carries ConsoleGUID.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveExchangeOrgData1(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgData1Request) As StagingMainUI.WsAzure.SaveExchangeOrgData1Response Implements StagingMainUI.WsAzure.IWSMigration.SaveExchangeOrgData1
            Return MyBase.Channel.SaveExchangeOrgData1(request)
        End Function
        
        ''' <summary>
        ''' ConsoleGUID travels as a plain String; nothing here checks its format, so any value
        ''' reaches the service as given.
        ''' </summary>
        Public Function SaveExchangeOrgData1(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo, ByVal ConsoleGUID As String) As Boolean
            Dim inValue As StagingMainUI.WsAzure.SaveExchangeOrgData1Request = New StagingMainUI.WsAzure.SaveExchangeOrgData1Request()
            inValue.SharedKey = SharedKey
            inValue.OrgInfo = OrgInfo
            inValue.ConsoleGUID = ConsoleGUID
            Dim retVal As StagingMainUI.WsAzure.SaveExchangeOrgData1Response = CType(Me,StagingMainUI.WsAzure.IWSMigration).SaveExchangeOrgData1(inValue)
            Return retVal.SaveExchangeOrgData1Result
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveExchangeOrgData1(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgData1Request, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSaveExchangeOrgData1
            Return MyBase.Channel.BeginSaveExchangeOrgData1(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The order key, organisation, GUID, then callback and state is the order
        ''' OnBeginSaveExchangeOrgData1 uses when it calls back in.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveExchangeOrgData1(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo, ByVal ConsoleGUID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SaveExchangeOrgData1Request = New StagingMainUI.WsAzure.SaveExchangeOrgData1Request()
            inValue.SharedKey = SharedKey
            inValue.OrgInfo = OrgInfo
            inValue.ConsoleGUID = ConsoleGUID
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSaveExchangeOrgData1(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSaveExchangeOrgData1(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveExchangeOrgData1Response Implements StagingMainUI.WsAzure.IWSMigration.EndSaveExchangeOrgData1
            Return MyBase.Channel.EndSaveExchangeOrgData1(result)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndSaveExchangeOrgData1(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.SaveExchangeOrgData1Response = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSaveExchangeOrgData1(result)
            Return retVal.SaveExchangeOrgData1Result
        End Function
        
        ''' <summary>
        ''' Three-slot array: index 0 SharedKey, index 1 ExchangeOrgInfo, index 2 ConsoleGUID. A
        ''' two-element array, such as the one the two-field operation builds, would fail here with
        ''' IndexOutOfRangeException at index 2.
        ''' </summary>
        Private Function OnBeginSaveExchangeOrgData1(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo = CType(inValues(1),StagingMainUI.WsAzure.ExchangeOrgInfo)
            Dim ConsoleGUID As String = CType(inValues(2),String)
            Return Me.BeginSaveExchangeOrgData1(SharedKey, OrgInfo, ConsoleGUID, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Unwraps through the Boolean End overload, so only SaveExchangeOrgData1Result reaches the
        ''' completed arguments, as element 0.
        ''' </summary>
        Private Function OnEndSaveExchangeOrgData1(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndSaveExchangeOrgData1(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnSaveExchangeOrgData1Completed(ByVal state As Object)
            If (Not (Me.SaveExchangeOrgData1CompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SaveExchangeOrgData1Completed(Me, New StagingMainUI.WsAzure.SaveExchangeOrgData1CompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState, leaving the handler with nothing to match the reply to a
        ''' particular call.
        ''' </summary>
        Public Overloads Sub SaveExchangeOrgData1Async(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo, ByVal ConsoleGUID As String)
            Me.SaveExchangeOrgData1Async(SharedKey, OrgInfo, ConsoleGUID, Nothing)
        End Sub
        
        Public Overloads Sub SaveExchangeOrgData1Async(ByVal SharedKey As String, ByVal OrgInfo As StagingMainUI.WsAzure.ExchangeOrgInfo, ByVal ConsoleGUID As String, ByVal userState As Object)
            If (Me.onBeginSaveExchangeOrgData1Delegate Is Nothing) Then
                Me.onBeginSaveExchangeOrgData1Delegate = AddressOf Me.OnBeginSaveExchangeOrgData1
            End If
            If (Me.onEndSaveExchangeOrgData1Delegate Is Nothing) Then
                Me.onEndSaveExchangeOrgData1Delegate = AddressOf Me.OnEndSaveExchangeOrgData1
            End If
            If (Me.onSaveExchangeOrgData1CompletedDelegate Is Nothing) Then
                Me.onSaveExchangeOrgData1CompletedDelegate = AddressOf Me.OnSaveExchangeOrgData1Completed
            End If
            ' ConsoleGUID must stay third in this array, matching the index the OnBegin adapter
            ' reads.
            MyBase.InvokeAsync(Me.onBeginSaveExchangeOrgData1Delegate, New Object() {SharedKey, OrgInfo, ConsoleGUID}, Me.onEndSaveExchangeOrgData1Delegate, Me.onSaveExchangeOrgData1CompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Contract method for saving a MigrationBatchInfo; it follows the same request, response
        ''' and Boolean result pattern as the other saves.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SaveMigrationBatchData(ByVal request As StagingMainUI.WsAzure.SaveMigrationBatchDataRequest) As StagingMainUI.WsAzure.SaveMigrationBatchDataResponse Implements StagingMainUI.WsAzure.IWSMigration.SaveMigrationBatchData
            Return MyBase.Channel.SaveMigrationBatchData(request)
        End Function
        
        ''' <summary>
        ''' Wraps SharedKey and Batch in a request and returns SaveMigrationBatchDataResult; a
        ''' failed call throws instead of returning.
        ''' </summary>
        Public Function SaveMigrationBatchData(ByVal SharedKey As String, ByVal Batch As StagingMainUI.WsAzure.MigrationBatchInfo) As Boolean
            Dim inValue As StagingMainUI.WsAzure.SaveMigrationBatchDataRequest = New StagingMainUI.WsAzure.SaveMigrationBatchDataRequest()
            inValue.SharedKey = SharedKey
            inValue.Batch = Batch
            Dim retVal As StagingMainUI.WsAzure.SaveMigrationBatchDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).SaveMigrationBatchData(inValue)
            Return retVal.SaveMigrationBatchDataResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveMigrationBatchData(ByVal request As StagingMainUI.WsAzure.SaveMigrationBatchDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginSaveMigrationBatchData
            Return MyBase.Channel.BeginSaveMigrationBatchData(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Asynchronous counterpart of the flattened save; its IAsyncResult is valid only with the
        ''' EndSaveMigrationBatchData methods.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSaveMigrationBatchData(ByVal SharedKey As String, ByVal Batch As StagingMainUI.WsAzure.MigrationBatchInfo, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.SaveMigrationBatchDataRequest = New StagingMainUI.WsAzure.SaveMigrationBatchDataRequest()
            inValue.SharedKey = SharedKey
            inValue.Batch = Batch
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginSaveMigrationBatchData(inValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function WsAzure_IWSMigration_EndSaveMigrationBatchData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveMigrationBatchDataResponse Implements StagingMainUI.WsAzure.IWSMigration.EndSaveMigrationBatchData
            Return MyBase.Channel.EndSaveMigrationBatchData(result)
        End Function
        
        ''' <summary>
        ''' Rethrows any service or transport failure from the call begun earlier, then returns the
        ''' Boolean result.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndSaveMigrationBatchData(ByVal result As System.IAsyncResult) As Boolean
            Dim retVal As StagingMainUI.WsAzure.SaveMigrationBatchDataResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndSaveMigrationBatchData(result)
            Return retVal.SaveMigrationBatchDataResult
        End Function
        
        ''' <summary>
        ''' Index 0 is the key and index 1 the batch, as packed by SaveMigrationBatchDataAsync.
        ''' </summary>
        Private Function OnBeginSaveMigrationBatchData(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Batch As StagingMainUI.WsAzure.MigrationBatchInfo = CType(inValues(1),StagingMainUI.WsAzure.MigrationBatchInfo)
            Return Me.BeginSaveMigrationBatchData(SharedKey, Batch, callback, asyncState)
        End Function
        
        Private Function OnEndSaveMigrationBatchData(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Boolean = Me.EndSaveMigrationBatchData(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' A missing handler means the batch result and any error are discarded silently.
        ''' </summary>
        Private Sub OnSaveMigrationBatchDataCompleted(ByVal state As Object)
            If (Not (Me.SaveMigrationBatchDataCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration).InvokeAsyncCompletedEventArgs)
                RaiseEvent SaveMigrationBatchDataCompleted(Me, New StagingMainUI.WsAzure.SaveMigrationBatchDataCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub SaveMigrationBatchDataAsync(ByVal SharedKey As String, ByVal Batch As StagingMainUI.WsAzure.MigrationBatchInfo)
            Me.SaveMigrationBatchDataAsync(SharedKey, Batch, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates and caches the migration batch delegates before handing them to
        ''' InvokeAsync.
        ''' </summary>
        Public Overloads Sub SaveMigrationBatchDataAsync(ByVal SharedKey As String, ByVal Batch As StagingMainUI.WsAzure.MigrationBatchInfo, ByVal userState As Object)
            If (Me.onBeginSaveMigrationBatchDataDelegate Is Nothing) Then
                Me.onBeginSaveMigrationBatchDataDelegate = AddressOf Me.OnBeginSaveMigrationBatchData
            End If
            If (Me.onEndSaveMigrationBatchDataDelegate Is Nothing) Then
                Me.onEndSaveMigrationBatchDataDelegate = AddressOf Me.OnEndSaveMigrationBatchData
            End If
            If (Me.onSaveMigrationBatchDataCompletedDelegate Is Nothing) Then
                Me.onSaveMigrationBatchDataCompletedDelegate = AddressOf Me.OnSaveMigrationBatchDataCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginSaveMigrationBatchDataDelegate, New Object() {SharedKey, Batch}, Me.onEndSaveMigrationBatchDataDelegate, Me.onSaveMigrationBatchDataCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Contract method for the generic read: the request carries SharedKey, a Type string and a
        ''' data array, and the response returns both a Boolean and a data array.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Generic_ReadOperation(ByVal request As StagingMainUI.WsAzure.Generic_ReadOperationRequest) As StagingMainUI.WsAzure.Generic_ReadOperationResponse Implements StagingMainUI.WsAzure.IWSMigration.Generic_ReadOperation
            Return MyBase.Channel.Generic_ReadOperation(request)
        End Function
        
        ''' <summary>
        ''' data is ByRef and works both ways: the caller's array goes out in the request and is
        ''' then replaced by the array in the response. Passing two entries that the service answers
        ''' with five leaves the caller holding the five-entry array. If the call throws, data keeps
        ''' its old value because the assignment never runs.
        ''' </summary>
        Public Function Generic_ReadOperation(ByVal SharedKey As String, ByVal Type As String, ByRef data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType) As Boolean
            Dim inValue As StagingMainUI.WsAzure.Generic_ReadOperationRequest = New StagingMainUI.WsAzure.Generic_ReadOperationRequest()
            inValue.SharedKey = SharedKey
            inValue.Type = Type
            inValue.data = data
            Dim retVal As StagingMainUI.WsAzure.Generic_ReadOperationResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).Generic_ReadOperation(inValue)
            ' Whatever the response holds, including Nothing, replaces the caller's reference, so
            ' a supplied array can come back as Nothing.
            data = retVal.data
            Return retVal.Generic_ReadOperationResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGeneric_ReadOperation(ByVal request As StagingMainUI.WsAzure.Generic_ReadOperationRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements StagingMainUI.WsAzure.IWSMigration.BeginGeneric_ReadOperation
            Return MyBase.Channel.BeginGeneric_ReadOperation(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Here data is ByVal: only the outgoing array is sent, and the returned array is collected
        ''' by the End overload with the ByRef parameter.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGeneric_ReadOperation(ByVal SharedKey As String, ByVal Type As String, ByVal data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As StagingMainUI.WsAzure.Generic_ReadOperationRequest = New StagingMainUI.WsAzure.Generic_ReadOperationRequest()
            inValue.SharedKey = SharedKey
            inValue.Type = Type
            inValue.data = data
            Return CType(Me,StagingMainUI.WsAzure.IWSMigration).BeginGeneric_ReadOperation(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Unlike the save operations, this contract End method keeps its plain name, because the
        ''' unwrapping overload below adds a ByRef data parameter and so has a different signature.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGeneric_ReadOperation(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.Generic_ReadOperationResponse Implements StagingMainUI.WsAzure.IWSMigration.EndGeneric_ReadOperation
            Return MyBase.Channel.EndGeneric_ReadOperation(result)
        End Function
        
        ''' <summary>
        ''' Copies the response's data into the caller's variable before returning the Boolean,
        ''' mirroring the synchronous overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGeneric_ReadOperation(ByVal result As System.IAsyncResult, ByRef data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType) As Boolean
            Dim retVal As StagingMainUI.WsAzure.Generic_ReadOperationResponse = CType(Me,StagingMainUI.WsAzure.IWSMigration).EndGeneric_ReadOperation(result)
            data = retVal.data
            Return retVal.Generic_ReadOperationResult
        End Function
        
        ''' <summary>
        ''' Index 2 may hold Nothing; CType of a Nothing reference to an array type yields Nothing
        ''' rather than throwing.
        ''' </summary>
        Private Function OnBeginGeneric_ReadOperation(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim SharedKey As String = CType(inValues(0),String)
            Dim Type As String = CType(inValues(1),String)
            Dim data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType = CType(inValues(2),StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType())
            Return Me.BeginGeneric_ReadOperation(SharedKey, Type, data, callback, asyncState)
        End Function
        
        Private Function OnEndGeneric_ReadOperation(ByVal result As System.IAsyncResult) As Object()
            ' GetDefaultValueForInitialization gives the array type's default, Nothing; the
            ' variable only needs a value before being passed ByRef, and EndGeneric_ReadOperation
            ' overwrites it.
            Dim data() As StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType = Me.GetDefaultValueForInitialization(Of StagingMainUI.WsAzure.ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType())()
            Dim retVal As Boolean = Me.EndGeneric_ReadOperation(result, data)
            ' Results layout differs from the save operations: index 0 holds the returned data
            ' array and index 1 the Boolean, so a True reply with three entries yields {array of
            ' 3, True}.
            Return New Object() {data, retVal}
        End Function
        
    End Class
    
End Namespace
