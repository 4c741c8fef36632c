Option Strict On
Option Explicit On


Namespace WsMigration
    
    ''' <summary>
    ''' SOAP client for the migration service. Every operation follows one pattern: a blocking
    ''' method that calls Invoke, two Async overloads that call InvokeAsync, and a private handler
    ''' that raises the matching Completed event. The binding name and namespace here must match the
    ''' service description, or the server will not recognise the requests.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IWSMigration", [Namespace]:="http://tempuri.org/")>  _
    Public Class WSMigration
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' There is one cached callback per operation, each created on the first asynchronous call
        ''' of that operation.
        ''' </summary>
        Private SaveConsoleDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the delegate to OnSaveMetricsDataOperationCompleted. It stays Nothing until
        ''' SaveMetricsDataAsync first runs with a userState argument, directly or through its
        ''' shorter overload.
        ''' </summary>
        Private SaveMetricsDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by the first call of SaveExchangeOrgDataAsync and then reused by every later
        ''' asynchronous call of that operation on this instance.
        ''' </summary>
        Private SaveExchangeOrgDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Belongs to SaveExchangeOrgData1 alone, apart from the SaveExchangeOrgData field.
        ''' Completions of the two operations therefore go through different handlers and raise
        ''' different events.
        ''' </summary>
        Private SaveExchangeOrgData1OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The SaveMigrationBatchData callback. After the first asynchronous call it points at
        ''' OnSaveMigrationBatchDataOperationCompleted.
        ''' </summary>
        Private SaveMigrationBatchDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Generic_ReadOperation callback. Its handler hands the whole Results array to the
        ''' event args, and here that array includes the returned key-value array as well as the
        ''' Boolean.
        ''' </summary>
        Private Generic_ReadOperationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Generic_WriteOperation callback. The completion it leads to carries only the Boolean
        ''' result and its presence flag.
        ''' </summary>
        Private Generic_WriteOperationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The GetMigrationBatch callback. Its handler passes on the single MigrationBatchInfo
        ''' result, which may be Nothing.
        ''' </summary>
        Private GetMigrationBatchOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The UpdateMigrationBatchStats callback, set on the first asynchronous call of that
        ''' operation.
        ''' </summary>
        Private UpdateMigrationBatchStatsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The UpdateUserStatus callback, set on the first asynchronous call of that operation.
        ''' </summary>
        Private UpdateUserStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The GetBatchesByTargetOrg callback. The completion carries one SQLBatchData.
        ''' </summary>
        Private GetBatchesByTargetOrgOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The GetAllMigrationConsoles callback. The completion carries one SQLMigrationConsoles
        ''' object.
        ''' </summary>
        Private GetAllMigrationConsolesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The GetAllMigrationUsers callback. The completion carries the typed users table.
        ''' </summary>
        Private GetAllMigrationUsersOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The SendEmail callback. Its handler builds plain AsyncCompletedEventArgs, because the
        ''' operation returns nothing.
        ''' </summary>
        Private SendEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The SendEmailwithAttachment callback. Like SendEmail, the completion reports only error,
        ''' cancellation and user state.
        ''' </summary>
        Private SendEmailwithAttachmentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The SetConsoleMessage callback, for another operation with no result value.
        ''' </summary>
        Private SetConsoleMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The GetConsoleMessages callback. The completion carries the ConsoleMessage array.
        ''' </summary>
        Private GetConsoleMessagesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The GetAllConsolesGUID callback. The completion carries one String.
        ''' </summary>
        Private GetAllConsolesGUIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The ServiceReady callback. The completion carries the readiness Boolean and its presence
        ''' flag.
        ''' </summary>
        Private ServiceReadyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The DoSaveLicenseTransfer callback. The completion carries the Boolean outcome and its
        ''' presence flag.
        ''' </summary>
        Private DoSaveLicenseTransferOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The CheckForPendingLicenseRequest callback. The completion carries the LicenseTransfer
        ''' array.
        ''' </summary>
        Private CheckForPendingLicenseRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The DeleteLicenseRequest callback. The completion carries the Boolean outcome and its
        ''' presence flag.
        ''' </summary>
        Private DeleteLicenseRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This becomes True once the credential setting has been decided, either by the caller or
        ''' by the constructor for a non-local address. After that the Url setter never overrides
        ''' it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The order below matters. The address is set first, because the credential test that
        ''' follows reads Me.Url and only sees the settings value after that assignment.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs before anything here reads or writes Url or
            ' UseDefaultCredentials, so the base defaults already exist when the lines below
            ' change them.
            MyBase.New
            ' The endpoint address comes from application settings, so changing the address there
            ' needs no code change. The assignment goes through the shadowed Url setter.
            Me.Url = Global.My.MySettings.Default.LicenseWizard_WsMigration_WSMigration
            ' A localhost endpoint on a high port sends the process's own Windows credentials, and
            ' the flag stays False so that a later move to a remote address can switch them off
            ' again. Any other address leaves credentials at the base default and counts as
            ' explicitly set, so the Url setter never changes them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter, which also sets the flag to
                ' True. The next line must come after it to put the flag back to False. If the two
                ' lines were swapped, the flag would end True, and a later move to a remote
                ' address would keep sending Windows credentials.
                Me.UseDefaultCredentials = true
                ' Left False so the Url setter can still switch the credentials off when the
                ' address later moves away from localhost.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For example, a settings value on localhost port 80, or on any other host, lands
                ' here. From then on the Url setter never touches UseDefaultCredentials for this
                ' instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Like UseDefaultCredentials, this is shadowed. Assigning Url through a base-type
        ''' reference bypasses the credential rule in this setter.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads straight from the base, so the value seen here is also the address that
                ' Invoke and InvokeAsync send to.
                Return MyBase.Url
            End Get
            Set
                ' All three tests read the old address from MyBase.Url before it is replaced.
                ' Example: old address on localhost port 8080, flag False, new address on a remote
                ' host, so all three pass and credentials are turned off. If the new address is
                ' localhost port 9000, the third test fails and nothing changes. During the
                ' constructor the old address is Nothing, so the first test fails.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written through MyBase, not Me, so the flag stays False; the shadowed setter
                    ' would mark the choice explicit. Nothing in this setter turns credentials
                    ' back on if the address returns to localhost.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned last, so the checks above compare the previous address with the new
                ' one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowing makes any assignment by a caller through this type count as an explicit choice
        ''' that the Url setter will respect.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Returns the base value, which the Url setter may have changed without touching
                ' the flag.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The value goes to the base first, and then the flag is set. This happens whether
                ' the caller chose True or False, so either choice locks out the Url setter's
                ' rule.
                MyBase.UseDefaultCredentials = value
                ' Outside the constructor, nothing in this class sets the flag back to False, so
                ' once a caller sets it, it stays set.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event fires once per Async call, including calls that failed or were
        ''' cancelled.
        ''' </summary>
        Public Event SaveConsoleDataCompleted As SaveConsoleDataCompletedEventHandler
        
        ''' <summary>
        ''' Raised from OnSaveMetricsDataOperationCompleted with args built from the whole Results
        ''' array of that call.
        ''' </summary>
        Public Event SaveMetricsDataCompleted As SaveMetricsDataCompletedEventHandler
        
        ''' <summary>
        ''' Listeners are checked when the call finishes, not when it starts. A handler attached
        ''' after SaveExchangeOrgDataAsync returns but before the reply arrives still receives the
        ''' outcome.
        ''' </summary>
        Public Event SaveExchangeOrgDataCompleted As SaveExchangeOrgDataCompletedEventHandler
        
        ''' <summary>
        ''' Separate from SaveExchangeOrgDataCompleted. A handler on one does not see completions of
        ''' the other operation.
        ''' </summary>
        Public Event SaveExchangeOrgData1Completed As SaveExchangeOrgData1CompletedEventHandler
        
        ''' <summary>
        ''' Raised for SaveMigrationBatchDataAsync calls. Its Results hold the Boolean first and its
        ''' presence flag second.
        ''' </summary>
        Public Event SaveMigrationBatchDataCompleted As SaveMigrationBatchDataCompletedEventHandler
        
        ''' <summary>
        ''' Its args receive three results in this order: the returned array, the Boolean, and the
        ''' Boolean's presence flag.
        ''' </summary>
        Public Event Generic_ReadOperationCompleted As Generic_ReadOperationCompletedEventHandler
        
        ''' <summary>
        ''' Its args receive two results, the Boolean and its presence flag, because the array is
        ''' not returned.
        ''' </summary>
        Public Event Generic_WriteOperationCompleted As Generic_WriteOperationCompletedEventHandler
        
        ''' <summary>
        ''' Results hold one item, the MigrationBatchInfo, which is Nothing when the response
        ''' element was nil.
        ''' </summary>
        Public Event GetMigrationBatchCompleted As GetMigrationBatchCompletedEventHandler
        
        ''' <summary>
        ''' Carries the UpdateMigrationBatchStats Boolean and its presence flag, or Error when the
        ''' call failed.
        ''' </summary>
        Public Event UpdateMigrationBatchStatsCompleted As UpdateMigrationBatchStatsCompletedEventHandler
        
        ''' <summary>
        ''' Carries the UpdateUserStatus Boolean and its presence flag, or Error when the call
        ''' failed.
        ''' </summary>
        Public Event UpdateUserStatusCompleted As UpdateUserStatusCompletedEventHandler
        
        ''' <summary>
        ''' Results hold one SQLBatchData, possibly Nothing.
        ''' </summary>
        Public Event GetBatchesByTargetOrgCompleted As GetBatchesByTargetOrgCompletedEventHandler
        
        ''' <summary>
        ''' Results hold one SQLMigrationConsoles, possibly Nothing.
        ''' </summary>
        Public Event GetAllMigrationConsolesCompleted As GetAllMigrationConsolesCompletedEventHandler
        
        ''' <summary>
        ''' Results hold the typed MigrationUsersDataTable returned by the service.
        ''' </summary>
        Public Event GetAllMigrationUsersCompleted As GetAllMigrationUsersCompletedEventHandler
        
        ''' <summary>
        ''' Raised with AsyncCompletedEventArgs only, so handlers have no Results to read and judge
        ''' success by Error.
        ''' </summary>
        Public Event SendEmailCompleted As SendEmailCompletedEventHandler
        
        ''' <summary>
        ''' Also raised with plain AsyncCompletedEventArgs. Error is the only failure signal.
        ''' </summary>
        Public Event SendEmailwithAttachmentCompleted As SendEmailwithAttachmentCompletedEventHandler
        
        ''' <summary>
        ''' Plain AsyncCompletedEventArgs again, because SetConsoleMessage has no output.
        ''' </summary>
        Public Event SetConsoleMessageCompleted As SetConsoleMessageCompletedEventHandler
        
        ''' <summary>
        ''' Results hold the ConsoleMessage array, which may be Nothing or empty.
        ''' </summary>
        Public Event GetConsoleMessagesCompleted As GetConsoleMessagesCompletedEventHandler
        
        ''' <summary>
        ''' Results hold one String, which may be Nothing.
        ''' </summary>
        Public Event GetAllConsolesGUIDCompleted As GetAllConsolesGUIDCompletedEventHandler
        
        ''' <summary>
        ''' Carries the readiness Boolean and its presence flag. Check Error first, since a failed
        ''' call has no meaningful result.
        ''' </summary>
        Public Event ServiceReadyCompleted As ServiceReadyCompletedEventHandler
        
        ''' <summary>
        ''' Carries the DoSaveLicenseTransfer Boolean and its presence flag.
        ''' </summary>
        Public Event DoSaveLicenseTransferCompleted As DoSaveLicenseTransferCompletedEventHandler
        
        ''' <summary>
        ''' Results hold the LicenseTransfer array, which may be Nothing or empty.
        ''' </summary>
        Public Event CheckForPendingLicenseRequestCompleted As CheckForPendingLicenseRequestCompletedEventHandler
        
        ''' <summary>
        ''' Carries the DeleteLicenseRequest Boolean and its presence flag.
        ''' </summary>
        Public Event DeleteLicenseRequestCompleted As DeleteLicenseRequestCompletedEventHandler
        
        ''' <summary>
        ''' Wrapped literal style makes each parameter name an element name inside the request
        ''' wrapper, so renaming a parameter changes the XML sent. The action string must match the
        ''' service contract exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SaveConsoleData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveConsoleData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Console As ConsoleHost, ByRef SaveConsoleDataResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef SaveConsoleDataResultSpecified As Boolean)
            ' Invoke looks up the operation by this name among the methods carrying
            ' SoapDocumentMethod, so the string must equal the method name. The object array lists
            ' the input parameters in declaration order.
            Dim results() As Object = Me.Invoke("SaveConsoleData", New Object() {SharedKey, Console})
            ' Invoke returns the ByRef values in declaration order: the result first, then whether
            ' the response contained it.
            SaveConsoleDataResult = CType(results(0),Boolean)
            ' When this is False, the service sent no result element, and SaveConsoleDataResult
            ' holds only the default False. Check this flag before treating False as failure.
            SaveConsoleDataResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' This overload passes Nothing as userState. Its completion therefore carries no state
        ''' that tells it apart from other calls started the same way.
        ''' </summary>
        Public Overloads Sub SaveConsoleDataAsync(ByVal SharedKey As String, ByVal Console As ConsoleHost)
            Me.SaveConsoleDataAsync(SharedKey, Console, Nothing)
        End Sub
        
        ''' <summary>
        ''' This starts the call and returns at once; the outcome arrives through
        ''' SaveConsoleDataCompleted. userState comes back in the event args and selects the call
        ''' for CancelAsync, so calls that overlap should each get their own userState object.
        ''' </summary>
        Public Overloads Sub SaveConsoleDataAsync(ByVal SharedKey As String, ByVal Console As ConsoleHost, ByVal userState As Object)
            ' The callback delegate is built on first use and cached in the field, so every later
            ' call reuses it.
            If (Me.SaveConsoleDataOperationCompleted Is Nothing) Then
                ' Later calls skip this line and reuse the same delegate, so every completion of
                ' this operation runs the same handler.
                Me.SaveConsoleDataOperationCompleted = AddressOf Me.OnSaveConsoleDataOperationCompleted
            End If
            ' The base class raises the callback through the synchronization context that is
            ' current when this line runs. When the call starts on a Windows Forms UI thread, the
            ' handler runs on that UI thread.
            Me.InvokeAsync("SaveConsoleData", New Object() {SharedKey, Console}, Me.SaveConsoleDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a SaveConsoleData call finishes, through the callback passed to InvokeAsync.
        ''' It turns the base class's completion data into the operation's own event.
        ''' </summary>
        Private Sub OnSaveConsoleDataOperationCompleted(ByVal arg As Object)
            ' SaveConsoleDataCompletedEvent is the hidden field behind the event. When no handler
            ' is attached, the outcome is dropped without building event args.
            If (Not (Me.SaveConsoleDataCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs as the callback argument, so this
                ' cast matches what InvokeAsync delivers.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState pass through unchanged. A failed call shows up
                ' here with Error set, not as an exception from the Async method.
                RaiseEvent SaveConsoleDataCompleted(Me, New SaveConsoleDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SaveMetricsData sends the key and one MetricsData object. The action and namespaces in
        ''' this attribute must match the service contract.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SaveMetricsData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveMetricsData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Metrics As MetricsData, ByRef SaveMetricsDataResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef SaveMetricsDataResultSpecified As Boolean)
            ' Same layout as SaveConsoleData: the result in results(0), its presence flag in
            ' results(1).
            Dim results() As Object = Me.Invoke("SaveMetricsData", New Object() {SharedKey, Metrics})
            ' CType unboxes the Boolean that Invoke placed in the results array. Option Strict
            ' requires the explicit conversion.
            SaveMetricsDataResult = CType(results(0),Boolean)
            ' A False here means the response had no result element, and then the value read on
            ' the line above is only the default.
            SaveMetricsDataResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' A userState of Nothing means overlapping SaveMetricsData calls cannot be told apart in
        ''' their Completed args.
        ''' </summary>
        Public Overloads Sub SaveMetricsDataAsync(ByVal SharedKey As String, ByVal Metrics As MetricsData)
            Me.SaveMetricsDataAsync(SharedKey, Metrics, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same two steps as SaveConsoleDataAsync: cache the callback on first use, then start
        ''' the call and return at once.
        ''' </summary>
        Public Overloads Sub SaveMetricsDataAsync(ByVal SharedKey As String, ByVal Metrics As MetricsData, ByVal userState As Object)
            If (Me.SaveMetricsDataOperationCompleted Is Nothing) Then
                Me.SaveMetricsDataOperationCompleted = AddressOf Me.OnSaveMetricsDataOperationCompleted
            End If
            Me.InvokeAsync("SaveMetricsData", New Object() {SharedKey, Metrics}, Me.SaveMetricsDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SaveMetricsDataCompleted only when at least one handler is attached; otherwise
        ''' the outcome is dropped.
        ''' </summary>
        Private Sub OnSaveMetricsDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveMetricsDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState go through unchanged. A failure shows up
                ' here as Error, not as an exception.
                RaiseEvent SaveMetricsDataCompleted(Me, New SaveMetricsDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SaveExchangeOrgData sends the key and one ExchangeOrgInfo. Both are sent as nil elements
        ''' when Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SaveExchangeOrgData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveExchangeOrgData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal OrgInfo As ExchangeOrgInfo, ByRef SaveExchangeOrgDataResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef SaveExchangeOrgDataResultSpecified As Boolean)
            ' Same layout as SaveConsoleData: the result in results(0), its presence flag in
            ' results(1).
            Dim results() As Object = Me.Invoke("SaveExchangeOrgData", New Object() {SharedKey, OrgInfo})
            SaveExchangeOrgDataResult = CType(results(0),Boolean)
            SaveExchangeOrgDataResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts SaveExchangeOrgData without a userState. The result arrives only through
        ''' SaveExchangeOrgDataCompleted.
        ''' </summary>
        Public Overloads Sub SaveExchangeOrgDataAsync(ByVal SharedKey As String, ByVal OrgInfo As ExchangeOrgInfo)
            Me.SaveExchangeOrgDataAsync(SharedKey, OrgInfo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Give each overlapping call its own userState. The base class rejects a second pending
        ''' call that reuses a userState still in use.
        ''' </summary>
        Public Overloads Sub SaveExchangeOrgDataAsync(ByVal SharedKey As String, ByVal OrgInfo As ExchangeOrgInfo, ByVal userState As Object)
            If (Me.SaveExchangeOrgDataOperationCompleted Is Nothing) Then
                Me.SaveExchangeOrgDataOperationCompleted = AddressOf Me.OnSaveExchangeOrgDataOperationCompleted
            End If
            ' The object array must list SharedKey then OrgInfo, the same order as the synchronous
            ' method, because the values are matched to elements by position.
            Me.InvokeAsync("SaveExchangeOrgData", New Object() {SharedKey, OrgInfo}, Me.SaveExchangeOrgDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs through the cached callback once the reply arrives, or after an error or a
        ''' cancellation.
        ''' </summary>
        Private Sub OnSaveExchangeOrgDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveExchangeOrgDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds SaveExchangeOrgDataCompletedEventArgs from the raw results, which hold
                ' the Boolean and its presence flag.
                RaiseEvent SaveExchangeOrgDataCompleted(Me, New SaveExchangeOrgDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This differs from SaveExchangeOrgData by ConsoleGUID, which has no IsNullable, so
        ''' Nothing omits it from the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SaveExchangeOrgData1", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveExchangeOrgData1(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal OrgInfo As ExchangeOrgInfo, ByVal ConsoleGUID As String, ByRef SaveExchangeOrgData1Result As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef SaveExchangeOrgData1ResultSpecified As Boolean)
            ' ConsoleGUID is third in the array, after OrgInfo, matching the parameter order that
            ' the serializer pairs by position.
            Dim results() As Object = Me.Invoke("SaveExchangeOrgData1", New Object() {SharedKey, OrgInfo, ConsoleGUID})
            ' The two ByRef outputs fill results(0) and results(1), so the third input parameter
            ' does not shift them.
            SaveExchangeOrgData1Result = CType(results(0),Boolean)
            SaveExchangeOrgData1ResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts SaveExchangeOrgData1 without a userState, so its completion cannot be matched by
        ''' state.
        ''' </summary>
        Public Overloads Sub SaveExchangeOrgData1Async(ByVal SharedKey As String, ByVal OrgInfo As ExchangeOrgInfo, ByVal ConsoleGUID As String)
            Me.SaveExchangeOrgData1Async(SharedKey, OrgInfo, ConsoleGUID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the SaveExchangeOrgData1 callback on first use, then starts the call. This
        ''' operation's callback is separate from SaveExchangeOrgData's.
        ''' </summary>
        Public Overloads Sub SaveExchangeOrgData1Async(ByVal SharedKey As String, ByVal OrgInfo As ExchangeOrgInfo, ByVal ConsoleGUID As String, ByVal userState As Object)
            If (Me.SaveExchangeOrgData1OperationCompleted Is Nothing) Then
                Me.SaveExchangeOrgData1OperationCompleted = AddressOf Me.OnSaveExchangeOrgData1OperationCompleted
            End If
            ' Sends the same three values as the synchronous form, in the same order.
            Me.InvokeAsync("SaveExchangeOrgData1", New Object() {SharedKey, OrgInfo, ConsoleGUID}, Me.SaveExchangeOrgData1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SaveExchangeOrgData1Completed only if a handler is attached.
        ''' </summary>
        Private Sub OnSaveExchangeOrgData1OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveExchangeOrgData1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveExchangeOrgData1Completed(Me, New SaveExchangeOrgData1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SaveMigrationBatchData sends the key and one MigrationBatchInfo, each sent as a nil
        ''' element when Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SaveMigrationBatchData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveMigrationBatchData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Batch As MigrationBatchInfo, ByRef SaveMigrationBatchDataResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef SaveMigrationBatchDataResultSpecified As Boolean)
            ' Same layout as SaveConsoleData: the result in results(0), its presence flag in
            ' results(1).
            Dim results() As Object = Me.Invoke("SaveMigrationBatchData", New Object() {SharedKey, Batch})
            ' Unboxes the Boolean result from the first slot of the results array.
            SaveMigrationBatchDataResult = CType(results(0),Boolean)
            ' Read this before trusting the value above. False here means the service sent no
            ' result.
            SaveMigrationBatchDataResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts SaveMigrationBatchData with no userState attached.
        ''' </summary>
        Public Overloads Sub SaveMigrationBatchDataAsync(ByVal SharedKey As String, ByVal Batch As MigrationBatchInfo)
            Me.SaveMigrationBatchDataAsync(SharedKey, Batch, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts SaveMigrationBatchData; the outcome arrives through
        ''' SaveMigrationBatchDataCompleted.
        ''' </summary>
        Public Overloads Sub SaveMigrationBatchDataAsync(ByVal SharedKey As String, ByVal Batch As MigrationBatchInfo, ByVal userState As Object)
            If (Me.SaveMigrationBatchDataOperationCompleted Is Nothing) Then
                Me.SaveMigrationBatchDataOperationCompleted = AddressOf Me.OnSaveMigrationBatchDataOperationCompleted
            End If
            ' The call runs in the background, and this method returns before the service has
            ' replied.
            Me.InvokeAsync("SaveMigrationBatchData", New Object() {SharedKey, Batch}, Me.SaveMigrationBatchDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked through the cached callback when the SaveMigrationBatchData call ends for any
        ''' reason.
        ''' </summary>
        Private Sub OnSaveMigrationBatchDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveMigrationBatchDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args keep the raw results, so the Boolean and its flag are read from
                ' them in the same slots as in the synchronous form.
                RaiseEvent SaveMigrationBatchDataCompleted(Me, New SaveMigrationBatchDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The data array is both sent and replaced: the service receives the array passed in, and
        ''' the response array overwrites the caller's variable. Items use the element name
        ''' KeyValueOfstringanyType in the serialization arrays namespace, and null items are not
        ''' allowed inside the array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/Generic_ReadOperation", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Generic_ReadOperation(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Type As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringanyType", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)> ByRef data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByRef Generic_ReadOperationResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef Generic_ReadOperationResultSpecified As Boolean)
            ' The current contents of data are sent to the service before the array is replaced by
            ' the response.
            Dim results() As Object = Me.Invoke("Generic_ReadOperation", New Object() {SharedKey, Type, data})
            ' Because data is ByRef, it takes results(0), and the result flag and its Specified
            ' value move to results(1) and results(2). Adding or reordering ByRef parameters
            ' shifts every index after it.
            data = CType(results(0),ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType())
            ' The Boolean is second here, not first, because the ByRef array took results(0).
            Generic_ReadOperationResult = CType(results(1),Boolean)
            ' Presence flag for the Boolean, at index 2 for the same reason.
            Generic_ReadOperationResultSpecified = CType(results(2),Boolean)
        End Sub
        
        ''' <summary>
        ''' The asynchronous form takes data by value, so the array returned by the service is
        ''' available only from Generic_ReadOperationCompleted, never in the caller's variable.
        ''' </summary>
        Public Overloads Sub Generic_ReadOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType)
            ' Starts Generic_ReadOperation with no userState. The caller's data variable is never
            ' updated by this call.
            Me.Generic_ReadOperationAsync(SharedKey, Type, data, Nothing)
        End Sub
        
        ''' <summary>
        ''' The returned array must be read from Generic_ReadOperationCompleted's args.
        ''' </summary>
        Public Overloads Sub Generic_ReadOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByVal userState As Object)
            If (Me.Generic_ReadOperationOperationCompleted Is Nothing) Then
                Me.Generic_ReadOperationOperationCompleted = AddressOf Me.OnGeneric_ReadOperationOperationCompleted
            End If
            ' The array is passed in as input only. The response's version of it arrives in the
            ' completion results.
            Me.InvokeAsync("Generic_ReadOperation", New Object() {SharedKey, Type, data}, Me.Generic_ReadOperationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the Generic_ReadOperation call ends and forwards the three-slot results to the
        ''' event.
        ''' </summary>
        Private Sub OnGeneric_ReadOperationOperationCompleted(ByVal arg As Object)
            If (Not (Me.Generic_ReadOperationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results passed on keep the synchronous layout: array, Boolean, presence
                ' flag.
                RaiseEvent Generic_ReadOperationCompleted(Me, New Generic_ReadOperationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike Generic_ReadOperation, data is passed by value and only sent, so results hold
        ''' just the flag and its presence.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/Generic_WriteOperation", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Generic_WriteOperation(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Type As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute("KeyValueOfstringanyType", [Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)> ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByRef Generic_WriteOperationResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef Generic_WriteOperationResultSpecified As Boolean)
            ' data is listed third, after SharedKey and Type, matching the parameter order.
            Dim results() As Object = Me.Invoke("Generic_WriteOperation", New Object() {SharedKey, Type, data})
            ' Here the result sits in results(0), because no ByRef array comes before it.
            Generic_WriteOperationResult = CType(results(0),Boolean)
            ' Presence flag for the Boolean, in results(1).
            Generic_WriteOperationResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts Generic_WriteOperation with no userState.
        ''' </summary>
        Public Overloads Sub Generic_WriteOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType)
            Me.Generic_WriteOperationAsync(SharedKey, Type, data, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback on first use and starts the write. The outcome arrives through
        ''' Generic_WriteOperationCompleted.
        ''' </summary>
        Public Overloads Sub Generic_WriteOperationAsync(ByVal SharedKey As String, ByVal Type As String, ByVal data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType, ByVal userState As Object)
            If (Me.Generic_WriteOperationOperationCompleted Is Nothing) Then
                Me.Generic_WriteOperationOperationCompleted = AddressOf Me.OnGeneric_WriteOperationOperationCompleted
            End If
            ' Sends the same three inputs as the synchronous form. Nothing comes back except the
            ' Boolean and its flag.
            Me.InvokeAsync("Generic_WriteOperation", New Object() {SharedKey, Type, data}, Me.Generic_WriteOperationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises Generic_WriteOperationCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnGeneric_WriteOperationOperationCompleted(ByVal arg As Object)
            If (Not (Me.Generic_WriteOperationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Generic_WriteOperationCompleted(Me, New Generic_WriteOperationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' BatchGuid has no IsNullable, so Nothing leaves its element out of the request, while
        ''' SharedKey as Nothing is sent as an explicit nil element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/GetMigrationBatch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMigrationBatch(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, ByVal BatchGuid As String) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> MigrationBatchInfo
            ' Only two values are sent. With no ByRef parameters, results hold just the return
            ' value.
            Dim results() As Object = Me.Invoke("GetMigrationBatch", New Object() {SharedKey, BatchGuid})
            ' A nil result element comes back as Nothing, so callers must check for it before use.
            Return CType(results(0),MigrationBatchInfo)
        End Function
        
        ''' <summary>
        ''' Starts GetMigrationBatch with no userState.
        ''' </summary>
        Public Overloads Sub GetMigrationBatchAsync(ByVal SharedKey As String, ByVal BatchGuid As String)
            Me.GetMigrationBatchAsync(SharedKey, BatchGuid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts GetMigrationBatch; the batch arrives in the completion's
        ''' Results.
        ''' </summary>
        Public Overloads Sub GetMigrationBatchAsync(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal userState As Object)
            If (Me.GetMigrationBatchOperationCompleted Is Nothing) Then
                Me.GetMigrationBatchOperationCompleted = AddressOf Me.OnGetMigrationBatchOperationCompleted
            End If
            ' Sends SharedKey then BatchGuid, matching the synchronous form.
            Me.InvokeAsync("GetMigrationBatch", New Object() {SharedKey, BatchGuid}, Me.GetMigrationBatchOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the single-item results to GetMigrationBatchCompleted when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetMigrationBatchOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMigrationBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMigrationBatchCompleted(Me, New GetMigrationBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' status is sent as a nil element when it is Nothing, and BatchGuid is omitted when it is
        ''' Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/UpdateMigrationBatchStats", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateMigrationBatchStats(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, ByVal BatchGuid As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal status As BatchStatus, ByRef UpdateMigrationBatchStatsResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef UpdateMigrationBatchStatsResultSpecified As Boolean)
            ' status is the third element, after BatchGuid. The serializer pairs values with
            ' elements by position.
            Dim results() As Object = Me.Invoke("UpdateMigrationBatchStats", New Object() {SharedKey, BatchGuid, status})
            ' Same layout as the other status calls: the result first, then whether the response
            ' held it.
            UpdateMigrationBatchStatsResult = CType(results(0),Boolean)
            ' The flag read here tells a missing result apart from a real False.
            UpdateMigrationBatchStatsResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts UpdateMigrationBatchStats with no userState.
        ''' </summary>
        Public Overloads Sub UpdateMigrationBatchStatsAsync(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As BatchStatus)
            Me.UpdateMigrationBatchStatsAsync(SharedKey, BatchGuid, status, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the update; the Boolean arrives through
        ''' UpdateMigrationBatchStatsCompleted.
        ''' </summary>
        Public Overloads Sub UpdateMigrationBatchStatsAsync(ByVal SharedKey As String, ByVal BatchGuid As String, ByVal status As BatchStatus, ByVal userState As Object)
            If (Me.UpdateMigrationBatchStatsOperationCompleted Is Nothing) Then
                Me.UpdateMigrationBatchStatsOperationCompleted = AddressOf Me.OnUpdateMigrationBatchStatsOperationCompleted
            End If
            ' Sends the same three values as the synchronous form.
            Me.InvokeAsync("UpdateMigrationBatchStats", New Object() {SharedKey, BatchGuid, status}, Me.UpdateMigrationBatchStatsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the UpdateMigrationBatchStats call ends, including on error or cancellation.
        ''' </summary>
        Private Sub OnUpdateMigrationBatchStatsOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateMigrationBatchStatsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateMigrationBatchStatsCompleted(Me, New UpdateMigrationBatchStatsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole UserStatus object is serialized into the request. Only its public serializable
        ''' members reach the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/UpdateUserStatus", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateUserStatus(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal User As UserStatus, ByRef UpdateUserStatusResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef UpdateUserStatusResultSpecified As Boolean)
            ' Sends SharedKey then User. A User of Nothing goes as a nil element.
            Dim results() As Object = Me.Invoke("UpdateUserStatus", New Object() {SharedKey, User})
            ' The update's Boolean comes from results(0).
            UpdateUserStatusResult = CType(results(0),Boolean)
            ' When this is False, the update reply held no result, and the value above is just the
            ' default.
            UpdateUserStatusResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts UpdateUserStatus with no userState.
        ''' </summary>
        Public Overloads Sub UpdateUserStatusAsync(ByVal SharedKey As String, ByVal User As UserStatus)
            Me.UpdateUserStatusAsync(SharedKey, User, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts UpdateUserStatus, returning before the service replies.
        ''' </summary>
        Public Overloads Sub UpdateUserStatusAsync(ByVal SharedKey As String, ByVal User As UserStatus, ByVal userState As Object)
            If (Me.UpdateUserStatusOperationCompleted Is Nothing) Then
                Me.UpdateUserStatusOperationCompleted = AddressOf Me.OnUpdateUserStatusOperationCompleted
            End If
            ' The User object goes to the serializer here in the same way as in the synchronous
            ' call.
            Me.InvokeAsync("UpdateUserStatus", New Object() {SharedKey, User}, Me.UpdateUserStatusOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the outcome to UpdateUserStatusCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnUpdateUserStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateUserStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateUserStatusCompleted(Me, New UpdateUserStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is a single SQLBatchData object, not an array. A nil response gives Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/GetBatchesByTargetOrg", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBatchesByTargetOrg(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, ByVal TargetOrgGuid As String) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> SQLBatchData
            ' TargetOrgGuid has no IsNullable, so Nothing leaves its element out rather than
            ' sending nil.
            Dim results() As Object = Me.Invoke("GetBatchesByTargetOrg", New Object() {SharedKey, TargetOrgGuid})
            ' The cast passes Nothing through unchanged when the result element was nil.
            Return CType(results(0),SQLBatchData)
        End Function
        
        ''' <summary>
        ''' Starts GetBatchesByTargetOrg with no userState.
        ''' </summary>
        Public Overloads Sub GetBatchesByTargetOrgAsync(ByVal SharedKey As String, ByVal TargetOrgGuid As String)
            Me.GetBatchesByTargetOrgAsync(SharedKey, TargetOrgGuid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the query; the SQLBatchData arrives through
        ''' GetBatchesByTargetOrgCompleted.
        ''' </summary>
        Public Overloads Sub GetBatchesByTargetOrgAsync(ByVal SharedKey As String, ByVal TargetOrgGuid As String, ByVal userState As Object)
            If (Me.GetBatchesByTargetOrgOperationCompleted Is Nothing) Then
                Me.GetBatchesByTargetOrgOperationCompleted = AddressOf Me.OnGetBatchesByTargetOrgOperationCompleted
            End If
            ' Sends the key and the target organisation value, in parameter order.
            Me.InvokeAsync("GetBatchesByTargetOrg", New Object() {SharedKey, TargetOrgGuid}, Me.GetBatchesByTargetOrgOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the GetBatchesByTargetOrg call ends and forwards its one-item results.
        ''' </summary>
        Private Sub OnGetBatchesByTargetOrgOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBatchesByTargetOrgCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBatchesByTargetOrgCompleted(Me, New GetBatchesByTargetOrgCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A nil response gives Nothing, not an empty SQLMigrationConsoles.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/GetAllMigrationConsoles", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllMigrationConsoles(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> SQLMigrationConsoles
            ' Only the key is sent. The array holds one value.
            Dim results() As Object = Me.Invoke("GetAllMigrationConsoles", New Object() {SharedKey})
            ' Returns the deserialized consoles object, or Nothing for a nil element.
            Return CType(results(0),SQLMigrationConsoles)
        End Function
        
        ''' <summary>
        ''' Starts GetAllMigrationConsoles with no userState.
        ''' </summary>
        Public Overloads Sub GetAllMigrationConsolesAsync(ByVal SharedKey As String)
            Me.GetAllMigrationConsolesAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the query; the result arrives through
        ''' GetAllMigrationConsolesCompleted.
        ''' </summary>
        Public Overloads Sub GetAllMigrationConsolesAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.GetAllMigrationConsolesOperationCompleted Is Nothing) Then
                Me.GetAllMigrationConsolesOperationCompleted = AddressOf Me.OnGetAllMigrationConsolesOperationCompleted
            End If
            ' The single-value array still has to be an Object array, as InvokeAsync requires.
            Me.InvokeAsync("GetAllMigrationConsoles", New Object() {SharedKey}, Me.GetAllMigrationConsolesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the outcome only when GetAllMigrationConsolesCompleted has a handler.
        ''' </summary>
        Private Sub OnGetAllMigrationConsolesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllMigrationConsolesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllMigrationConsolesCompleted(Me, New GetAllMigrationConsolesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The response is deserialized straight into the typed
        ''' DsMigrationDB.MigrationUsersDataTable, so its columns come from that typed dataset.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/GetAllMigrationUsers", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllMigrationUsers(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> DsMigrationDB.MigrationUsersDataTable
            ' Only the key is sent, and the whole users table comes back in results(0).
            Dim results() As Object = Me.Invoke("GetAllMigrationUsers", New Object() {SharedKey})
            ' The cast gives the typed table, or Nothing when the result element was nil.
            Return CType(results(0),DsMigrationDB.MigrationUsersDataTable)
        End Function
        
        ''' <summary>
        ''' Starts GetAllMigrationUsers with no userState.
        ''' </summary>
        Public Overloads Sub GetAllMigrationUsersAsync(ByVal SharedKey As String)
            Me.GetAllMigrationUsersAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the query; the table arrives through
        ''' GetAllMigrationUsersCompleted.
        ''' </summary>
        Public Overloads Sub GetAllMigrationUsersAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.GetAllMigrationUsersOperationCompleted Is Nothing) Then
                Me.GetAllMigrationUsersOperationCompleted = AddressOf Me.OnGetAllMigrationUsersOperationCompleted
            End If
            ' Sends only the key, matching the synchronous form.
            Me.InvokeAsync("GetAllMigrationUsers", New Object() {SharedKey}, Me.GetAllMigrationUsersOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the table in Results to GetAllMigrationUsersCompleted when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetAllMigrationUsersOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllMigrationUsersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllMigrationUsersCompleted(Me, New GetAllMigrationUsersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' IsHTMLSpecified is not sent as an element itself. It tells the serializer whether to
        ''' include IsHTML, so when it is False the service gets no IsHTML element, whatever IsHTML
        ''' holds. A list passed as Nothing is sent as a nil element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SendEmail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendEmail(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Message As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Subject As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")> ByVal Tolist() As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")> ByVal CcList() As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")> ByVal BccList() As String, ByVal IsHTML As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal IsHTMLSpecified As Boolean)
            ' The return value of Invoke is discarded because this operation has no output.
            ' Success means no exception, and a server fault arrives as a SoapException.
            Me.Invoke("SendEmail", New Object() {SharedKey, Message, Subject, Tolist, CcList, BccList, IsHTML, IsHTMLSpecified})
        End Sub
        
        ''' <summary>
        ''' Starts SendEmail with no userState. The outcome is known only from Error in
        ''' SendEmailCompleted.
        ''' </summary>
        Public Overloads Sub SendEmailAsync(ByVal SharedKey As String, ByVal Message As String, ByVal Subject As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal IsHTMLSpecified As Boolean)
            Me.SendEmailAsync(SharedKey, Message, Subject, Tolist, CcList, BccList, IsHTML, IsHTMLSpecified, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts SendEmail. IsHTMLSpecified still decides whether IsHTML
        ''' is sent.
        ''' </summary>
        Public Overloads Sub SendEmailAsync(ByVal SharedKey As String, ByVal Message As String, ByVal Subject As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal IsHTMLSpecified As Boolean, ByVal userState As Object)
            If (Me.SendEmailOperationCompleted Is Nothing) Then
                Me.SendEmailOperationCompleted = AddressOf Me.OnSendEmailOperationCompleted
            End If
            ' The eight values follow the parameter order exactly, IsHTMLSpecified included, so
            ' the serializer can read the flag for IsHTML.
            Me.InvokeAsync("SendEmail", New Object() {SharedKey, Message, Subject, Tolist, CcList, BccList, IsHTML, IsHTMLSpecified}, Me.SendEmailOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the SendEmail call ends. With no handler attached, even a failure goes
        ''' unreported.
        ''' </summary>
        Private Sub OnSendEmailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no results to carry, plain AsyncCompletedEventArgs holds only Error,
                ' Cancelled and UserState.
                RaiseEvent SendEmailCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attachment travels as base64 text inside the request body, which grows it by a
        ''' third: 3000 bytes become 4000 characters. The parameter is named subject here but
        ''' Subject in SendEmail. XML names are case-sensitive, so each spelling must stay as the
        ''' service expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SendEmailwithAttachment", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendEmailwithAttachment(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Message As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal subject As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true)> ByVal Attachment() As Byte, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal AttachmentName As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")> ByVal Tolist() As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")> ByVal CcList() As String, <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays")> ByVal BccList() As String, ByVal IsHTML As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal IsHTMLSpecified As Boolean)
            ' The array order must follow the parameter list, because the serializer pairs values
            ' with elements by position.
            Me.Invoke("SendEmailwithAttachment", New Object() {SharedKey, Message, subject, Attachment, AttachmentName, Tolist, CcList, BccList, IsHTML, IsHTMLSpecified})
        End Sub
        
        ''' <summary>
        ''' Starts SendEmailwithAttachment with no userState.
        ''' </summary>
        Public Overloads Sub SendEmailwithAttachmentAsync(ByVal SharedKey As String, ByVal Message As String, ByVal subject As String, ByVal Attachment() As Byte, ByVal AttachmentName As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal IsHTMLSpecified As Boolean)
            Me.SendEmailwithAttachmentAsync(SharedKey, Message, subject, Attachment, AttachmentName, Tolist, CcList, BccList, IsHTML, IsHTMLSpecified, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the send. The attachment bytes travel in the same request
        ''' body as the other fields.
        ''' </summary>
        Public Overloads Sub SendEmailwithAttachmentAsync(ByVal SharedKey As String, ByVal Message As String, ByVal subject As String, ByVal Attachment() As Byte, ByVal AttachmentName As String, ByVal Tolist() As String, ByVal CcList() As String, ByVal BccList() As String, ByVal IsHTML As Boolean, ByVal IsHTMLSpecified As Boolean, ByVal userState As Object)
            If (Me.SendEmailwithAttachmentOperationCompleted Is Nothing) Then
                Me.SendEmailwithAttachmentOperationCompleted = AddressOf Me.OnSendEmailwithAttachmentOperationCompleted
            End If
            ' The ten values keep the synchronous order: the attachment and its name come right
            ' after subject.
            Me.InvokeAsync("SendEmailwithAttachment", New Object() {SharedKey, Message, subject, Attachment, AttachmentName, Tolist, CcList, BccList, IsHTML, IsHTMLSpecified}, Me.SendEmailwithAttachmentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards only error, cancellation and state to SendEmailwithAttachmentCompleted.
        ''' </summary>
        Private Sub OnSendEmailwithAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendEmailwithAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only Error tells the caller whether the mail request failed; there is no result
                ' value.
                RaiseEvent SendEmailwithAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There is no result. Success is only the absence of an exception.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/SetConsoleMessage", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetConsoleMessage(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Message As ConsoleMessage)
            ' Sends SharedKey then Message. The discarded return value holds nothing.
            Me.Invoke("SetConsoleMessage", New Object() {SharedKey, Message})
        End Sub
        
        ''' <summary>
        ''' Starts SetConsoleMessage with no userState.
        ''' </summary>
        Public Overloads Sub SetConsoleMessageAsync(ByVal SharedKey As String, ByVal Message As ConsoleMessage)
            Me.SetConsoleMessageAsync(SharedKey, Message, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts storing the message; the outcome arrives through
        ''' SetConsoleMessageCompleted.
        ''' </summary>
        Public Overloads Sub SetConsoleMessageAsync(ByVal SharedKey As String, ByVal Message As ConsoleMessage, ByVal userState As Object)
            If (Me.SetConsoleMessageOperationCompleted Is Nothing) Then
                Me.SetConsoleMessageOperationCompleted = AddressOf Me.OnSetConsoleMessageOperationCompleted
            End If
            ' Sends the same two values as the synchronous form.
            Me.InvokeAsync("SetConsoleMessage", New Object() {SharedKey, Message}, Me.SetConsoleMessageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the SetConsoleMessage call ends. The check skips event args when no handler is
        ''' attached.
        ''' </summary>
        Private Sub OnSetConsoleMessageOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetConsoleMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error is the only sign that the message was not stored.
                RaiseEvent SetConsoleMessageCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Items are read in the data contract namespace given here. A nil response gives Nothing
        ''' and an empty one gives an empty array, so callers must handle both.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/GetConsoleMessages", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetConsoleMessages(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, ByVal OrgGuid As String) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")> ConsoleMessage()
            ' OrgGuid has no IsNullable, so Nothing omits its element from the request.
            Dim results() As Object = Me.Invoke("GetConsoleMessages", New Object() {SharedKey, OrgGuid})
            ' The cast passes through Nothing, an empty array, or the filled array as the
            ' serializer produced it.
            Return CType(results(0),ConsoleMessage())
        End Function
        
        ''' <summary>
        ''' Starts GetConsoleMessages with no userState.
        ''' </summary>
        Public Overloads Sub GetConsoleMessagesAsync(ByVal SharedKey As String, ByVal OrgGuid As String)
            Me.GetConsoleMessagesAsync(SharedKey, OrgGuid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the query; the array arrives through
        ''' GetConsoleMessagesCompleted.
        ''' </summary>
        Public Overloads Sub GetConsoleMessagesAsync(ByVal SharedKey As String, ByVal OrgGuid As String, ByVal userState As Object)
            If (Me.GetConsoleMessagesOperationCompleted Is Nothing) Then
                Me.GetConsoleMessagesOperationCompleted = AddressOf Me.OnGetConsoleMessagesOperationCompleted
            End If
            ' Sends SharedKey then OrgGuid, in parameter order.
            Me.InvokeAsync("GetConsoleMessages", New Object() {SharedKey, OrgGuid}, Me.GetConsoleMessagesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the one-item results to GetConsoleMessagesCompleted when a handler is attached.
        ''' </summary>
        Private Sub OnGetConsoleMessagesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetConsoleMessagesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetConsoleMessagesCompleted(Me, New GetConsoleMessagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is one String, not an array. A missing element gives Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/GetAllConsolesGUID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllConsolesGUID(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String) As String
            ' Only the key is sent; the single String result sits in results(0).
            Dim results() As Object = Me.Invoke("GetAllConsolesGUID", New Object() {SharedKey})
            ' The String is returned as it came from the response, with no parsing or splitting
            ' here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts GetAllConsolesGUID with no userState.
        ''' </summary>
        Public Overloads Sub GetAllConsolesGUIDAsync(ByVal SharedKey As String)
            Me.GetAllConsolesGUIDAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the query; the String arrives through
        ''' GetAllConsolesGUIDCompleted.
        ''' </summary>
        Public Overloads Sub GetAllConsolesGUIDAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.GetAllConsolesGUIDOperationCompleted Is Nothing) Then
                Me.GetAllConsolesGUIDOperationCompleted = AddressOf Me.OnGetAllConsolesGUIDOperationCompleted
            End If
            ' Sends only the key, matching the synchronous form.
            Me.InvokeAsync("GetAllConsolesGUID", New Object() {SharedKey}, Me.GetAllConsolesGUIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the GetAllConsolesGUID call ends and forwards its results.
        ''' </summary>
        Private Sub OnGetAllConsolesGUIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllConsolesGUIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllConsolesGUIDCompleted(Me, New GetAllConsolesGUIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ServiceReadyResult False with ServiceReadyResultSpecified False means the response held
        ''' no answer, which is not the same as the service reporting that it is not ready.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/ServiceReady", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ServiceReady(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, ByRef ServiceReadyResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef ServiceReadyResultSpecified As Boolean)
            ' Sends only the key; the reply carries the readiness flag and its presence marker.
            Dim results() As Object = Me.Invoke("ServiceReady", New Object() {SharedKey})
            ' Unboxes the readiness value from results(0).
            ServiceReadyResult = CType(results(0),Boolean)
            ' Presence marker for the value above, in results(1).
            ServiceReadyResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts ServiceReady with no userState.
        ''' </summary>
        Public Overloads Sub ServiceReadyAsync(ByVal SharedKey As String)
            Me.ServiceReadyAsync(SharedKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the check; the answer arrives through
        ''' ServiceReadyCompleted.
        ''' </summary>
        Public Overloads Sub ServiceReadyAsync(ByVal SharedKey As String, ByVal userState As Object)
            If (Me.ServiceReadyOperationCompleted Is Nothing) Then
                Me.ServiceReadyOperationCompleted = AddressOf Me.OnServiceReadyOperationCompleted
            End If
            ' Sends only the key, as the synchronous form does.
            Me.InvokeAsync("ServiceReady", New Object() {SharedKey}, Me.ServiceReadyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ServiceReadyCompleted only if a handler is attached.
        ''' </summary>
        Private Sub OnServiceReadyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServiceReadyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServiceReadyCompleted(Me, New ServiceReadyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven String inputs follow SharedKey, each sent as a nil element when Nothing, in the
        ''' order listed here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/DoSaveLicenseTransfer", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DoSaveLicenseTransfer(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal MacID As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Description As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal data As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal emailaddress As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal HostName As String, ByRef DoSaveLicenseTransferResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef DoSaveLicenseTransferResultSpecified As Boolean)
            ' The array order must match the seven parameters exactly. For example, swapping
            ' password and data would send each value under the other element name.
            Dim results() As Object = Me.Invoke("DoSaveLicenseTransfer", New Object() {SharedKey, MacID, Description, password, data, emailaddress, HostName})
            ' True here is meaningful only when DoSaveLicenseTransferResultSpecified is also True.
            DoSaveLicenseTransferResult = CType(results(0),Boolean)
            ' Presence flag for the transfer outcome, in results(1).
            DoSaveLicenseTransferResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts DoSaveLicenseTransfer with no userState.
        ''' </summary>
        Public Overloads Sub DoSaveLicenseTransferAsync(ByVal SharedKey As String, ByVal MacID As String, ByVal Description As String, ByVal password As String, ByVal data As String, ByVal emailaddress As String, ByVal HostName As String)
            Me.DoSaveLicenseTransferAsync(SharedKey, MacID, Description, password, data, emailaddress, HostName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the transfer request; the Boolean arrives through
        ''' DoSaveLicenseTransferCompleted.
        ''' </summary>
        Public Overloads Sub DoSaveLicenseTransferAsync(ByVal SharedKey As String, ByVal MacID As String, ByVal Description As String, ByVal password As String, ByVal data As String, ByVal emailaddress As String, ByVal HostName As String, ByVal userState As Object)
            If (Me.DoSaveLicenseTransferOperationCompleted Is Nothing) Then
                Me.DoSaveLicenseTransferOperationCompleted = AddressOf Me.OnDoSaveLicenseTransferOperationCompleted
            End If
            ' Sends the same seven values as the synchronous form, in the same order.
            Me.InvokeAsync("DoSaveLicenseTransfer", New Object() {SharedKey, MacID, Description, password, data, emailaddress, HostName}, Me.DoSaveLicenseTransferOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the DoSaveLicenseTransfer call ends, including on error or cancellation.
        ''' </summary>
        Private Sub OnDoSaveLicenseTransferOperationCompleted(ByVal arg As Object)
            If (Not (Me.DoSaveLicenseTransferCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DoSaveLicenseTransferCompleted(Me, New DoSaveLicenseTransferCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is an array of LicenseTransfer. Nil gives Nothing and no matches can give an
        ''' empty array. Its items have the type that DeleteLicenseRequest takes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/CheckForPendingLicenseRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckForPendingLicenseRequest(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal EmailAddress As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal UserPassword As String) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics")> LicenseTransfer()
            ' Sends the key, the address and the password, in that order.
            Dim results() As Object = Me.Invoke("CheckForPendingLicenseRequest", New Object() {SharedKey, EmailAddress, UserPassword})
            ' The cast returns the array as deserialized. A caller handing items to
            ' DeleteLicenseRequest passes them one at a time.
            Return CType(results(0),LicenseTransfer())
        End Function
        
        ''' <summary>
        ''' Starts CheckForPendingLicenseRequest with no userState.
        ''' </summary>
        Public Overloads Sub CheckForPendingLicenseRequestAsync(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String)
            Me.CheckForPendingLicenseRequestAsync(SharedKey, EmailAddress, UserPassword, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the check; the array arrives through
        ''' CheckForPendingLicenseRequestCompleted.
        ''' </summary>
        Public Overloads Sub CheckForPendingLicenseRequestAsync(ByVal SharedKey As String, ByVal EmailAddress As String, ByVal UserPassword As String, ByVal userState As Object)
            If (Me.CheckForPendingLicenseRequestOperationCompleted Is Nothing) Then
                Me.CheckForPendingLicenseRequestOperationCompleted = AddressOf Me.OnCheckForPendingLicenseRequestOperationCompleted
            End If
            ' Sends the same three values as the synchronous form.
            Me.InvokeAsync("CheckForPendingLicenseRequest", New Object() {SharedKey, EmailAddress, UserPassword}, Me.CheckForPendingLicenseRequestOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the one-item results when CheckForPendingLicenseRequestCompleted has a handler.
        ''' </summary>
        Private Sub OnCheckForPendingLicenseRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckForPendingLicenseRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckForPendingLicenseRequestCompleted(Me, New CheckForPendingLicenseRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole LicenseTransfer object is sent under the element name Li, so renaming the
        ''' parameter changes the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWSMigration/DeleteLicenseRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteLicenseRequest(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal SharedKey As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal Li As LicenseTransfer, ByRef DeleteLicenseRequestResult As Boolean, <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef DeleteLicenseRequestResultSpecified As Boolean)
            ' Sends SharedKey then Li. An Li of Nothing goes as a nil element.
            Dim results() As Object = Me.Invoke("DeleteLicenseRequest", New Object() {SharedKey, Li})
            ' False together with a False Specified flag means the service returned no result, not
            ' that the delete was refused.
            DeleteLicenseRequestResult = CType(results(0),Boolean)
            ' Presence flag for the delete outcome, in results(1).
            DeleteLicenseRequestResultSpecified = CType(results(1),Boolean)
        End Sub
        
        ''' <summary>
        ''' Starts DeleteLicenseRequest with no userState.
        ''' </summary>
        Public Overloads Sub DeleteLicenseRequestAsync(ByVal SharedKey As String, ByVal Li As LicenseTransfer)
            Me.DeleteLicenseRequestAsync(SharedKey, Li, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback and starts the delete; the Boolean arrives through
        ''' DeleteLicenseRequestCompleted.
        ''' </summary>
        Public Overloads Sub DeleteLicenseRequestAsync(ByVal SharedKey As String, ByVal Li As LicenseTransfer, ByVal userState As Object)
            If (Me.DeleteLicenseRequestOperationCompleted Is Nothing) Then
                Me.DeleteLicenseRequestOperationCompleted = AddressOf Me.OnDeleteLicenseRequestOperationCompleted
            End If
            ' Sends the same two values as the synchronous form.
            Me.InvokeAsync("DeleteLicenseRequest", New Object() {SharedKey, Li}, Me.DeleteLicenseRequestOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the DeleteLicenseRequest call ends and forwards its results if a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnDeleteLicenseRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteLicenseRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteLicenseRequestCompleted(Me, New DeleteLicenseRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This forwards to the base class. It stops the pending call started with the same
        ''' userState, and that call's Completed event is then raised with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only asynchronous calls can be cancelled this way. A blocking call started with
            ' Invoke is not affected.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as a local endpoint: the host name localhost, in any
        ''' letter case, on port 1024 or higher. Both the constructor and the Url setter rely on it.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False here, before New Uri is reached.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing address is treated as not local, so the constructor and the Url setter
                ' leave credentials alone for it.
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed address. A bad
            ' settings value therefore fails in the constructor or in the Url setter, not at the
            ' first service call.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' For example, localhost on port 8080, written in upper or lower case, reaches
                ' this line.
                Return true
            End If
            ' Any remote host, or localhost below port 1024, ends here as not local.
            Return false
        End Function
    End Class
    
End Namespace
