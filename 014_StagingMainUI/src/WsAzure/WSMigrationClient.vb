' Proxy for the IWSMigration service contract: it inherits ClientBase, which owns the channel
' factory and channel, and implements the contract by sending each call through that channel. Each
' remote operation gets three private fields (a begin delegate, an end delegate and a completion
' callback), which match the three arguments ClientBase.InvokeAsync takes to run an operation
' asynchronously and report back on the caller's synchronization context. Public events hand typed
' completion results to subscribers. The constructors only decide how the endpoint is found: from
' configuration, from configuration with an overriding address, or from a binding and address
' given in code.
Option Strict On
Option Explicit On

Imports System.ServiceModel

Namespace WsAzure
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class WSMigrationClient
        Inherits System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration)
        Implements StagingMainUI.WsAzure.IWSMigration
        
        ''' <summary>
        ''' Begin part of the SaveConsoleData triple; a BeginOperationDelegate takes the input
        ''' arguments as an Object array plus an AsyncCallback and a state object, and returns the
        ''' IAsyncResult of the call it starts.
        ''' </summary>
        Private onBeginSaveConsoleDataDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End part; an EndOperationDelegate takes that IAsyncResult and returns the operation's
        ''' outputs as an Object array, so a service fault or transport error shows up at this step
        ''' rather than at the begin step.
        ''' </summary>
        Private onEndSaveConsoleDataDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' A SendOrPostCallback is posted to the SynchronizationContext captured when the
        ''' asynchronous call began, so for a caller on the UI thread the completion work runs back
        ''' on the UI thread; the object it receives is an InvokeAsyncCompletedEventArgs holding the
        ''' results or the error.
        ''' </summary>
        Private onSaveConsoleDataCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The same begin, end and completed layout repeats for every operation below, and each
        ''' operation keeps its own three fields, so changing one operation's asynchronous wiring
        ''' touches only its own triple.
        ''' </summary>
        Private onBeginSaveMetricsDataDelegate As BeginOperationDelegate
        
        Private onEndSaveMetricsDataDelegate As EndOperationDelegate
        
        Private onSaveMetricsDataCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginSaveExchangeOrgDataDelegate As BeginOperationDelegate
        
        Private onEndSaveExchangeOrgDataDelegate As EndOperationDelegate
        
        Private onSaveExchangeOrgDataCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' SaveExchangeOrgData1 is its own operation, separate from SaveExchangeOrgData, with its
        ''' own delegates, event and event-argument type; the suffix is part of its name and has to
        ''' stay identical wherever it appears.
        ''' </summary>
        Private onBeginSaveExchangeOrgData1Delegate As BeginOperationDelegate
        
        Private onEndSaveExchangeOrgData1Delegate As EndOperationDelegate
        
        Private onSaveExchangeOrgData1CompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginSaveMigrationBatchDataDelegate As BeginOperationDelegate
        
        Private onEndSaveMigrationBatchDataDelegate As EndOperationDelegate
        
        Private onSaveMigrationBatchDataCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGeneric_ReadOperationDelegate As BeginOperationDelegate
        
        Private onEndGeneric_ReadOperationDelegate As EndOperationDelegate
        
        Private onGeneric_ReadOperationCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGeneric_WriteOperationDelegate As BeginOperationDelegate
        
        Private onEndGeneric_WriteOperationDelegate As EndOperationDelegate
        
        Private onGeneric_WriteOperationCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetMigrationBatchDelegate As BeginOperationDelegate
        
        Private onEndGetMigrationBatchDelegate As EndOperationDelegate
        
        Private onGetMigrationBatchCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateMigrationBatchStatsDelegate As BeginOperationDelegate
        
        Private onEndUpdateMigrationBatchStatsDelegate As EndOperationDelegate
        
        Private onUpdateMigrationBatchStatsCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateUserStatusDelegate As BeginOperationDelegate
        
        Private onEndUpdateUserStatusDelegate As EndOperationDelegate
        
        Private onUpdateUserStatusCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetBatchesByTargetOrgDelegate As BeginOperationDelegate
        
        Private onEndGetBatchesByTargetOrgDelegate As EndOperationDelegate
        
        Private onGetBatchesByTargetOrgCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetAllMigrationConsolesDelegate As BeginOperationDelegate
        
        Private onEndGetAllMigrationConsolesDelegate As EndOperationDelegate
        
        Private onGetAllMigrationConsolesCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetAllMigrationUsersDelegate As BeginOperationDelegate
        
        Private onEndGetAllMigrationUsersDelegate As EndOperationDelegate
        
        Private onGetAllMigrationUsersCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' SendEmail and SendEmailwithAttachment below are two distinct operations with separate
        ''' triples, so a completion for one never arrives through the other's callback field.
        ''' </summary>
        Private onBeginSendEmailDelegate As BeginOperationDelegate
        
        Private onEndSendEmailDelegate As EndOperationDelegate
        
        Private onSendEmailCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginSendEmailwithAttachmentDelegate As BeginOperationDelegate
        
        Private onEndSendEmailwithAttachmentDelegate As EndOperationDelegate
        
        Private onSendEmailwithAttachmentCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginSetConsoleMessageDelegate As BeginOperationDelegate
        
        Private onEndSetConsoleMessageDelegate As EndOperationDelegate
        
        Private onSetConsoleMessageCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetConsoleMessagesDelegate As BeginOperationDelegate
        
        Private onEndGetConsoleMessagesDelegate As EndOperationDelegate
        
        Private onGetConsoleMessagesCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetAllConsolesGUIDDelegate As BeginOperationDelegate
        
        Private onEndGetAllConsolesGUIDDelegate As EndOperationDelegate
        
        Private onGetAllConsolesGUIDCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginServiceReadyDelegate As BeginOperationDelegate
        
        Private onEndServiceReadyDelegate As EndOperationDelegate
        
        Private onServiceReadyCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginDoSaveLicenseTransferDelegate As BeginOperationDelegate
        
        Private onEndDoSaveLicenseTransferDelegate As EndOperationDelegate
        
        Private onDoSaveLicenseTransferCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginCheckForPendingLicenseRequestDelegate As BeginOperationDelegate
        
        Private onEndCheckForPendingLicenseRequestDelegate As EndOperationDelegate
        
        Private onCheckForPendingLicenseRequestCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginDeleteLicenseRequestDelegate As BeginOperationDelegate
        
        Private onEndDeleteLicenseRequestDelegate As EndOperationDelegate
        
        Private onDeleteLicenseRequestCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetOffice365OrgNameDelegate As BeginOperationDelegate
        
        Private onEndGetOffice365OrgNameDelegate As EndOperationDelegate
        
        Private onGetOffice365OrgNameCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetOffice365OrgGuidDelegate As BeginOperationDelegate
        
        Private onEndGetOffice365OrgGuidDelegate As EndOperationDelegate
        
        Private onGetOffice365OrgGuidCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetOffice365OrgDetailsDelegate As BeginOperationDelegate
        
        Private onEndGetOffice365OrgDetailsDelegate As EndOperationDelegate
        
        Private onGetOffice365OrgDetailsCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The LDAP request operations below (save, get next, delete) each keep their own triple
        ''' like the rest, so their completions are reported independently of one another.
        ''' </summary>
        Private onBeginSaveNewLDAPInstanceRequestDelegate As BeginOperationDelegate
        
        Private onEndSaveNewLDAPInstanceRequestDelegate As EndOperationDelegate
        
        Private onSaveNewLDAPInstanceRequestCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetNextRequestInLDAP365InstanceQueueDelegate As BeginOperationDelegate
        
        Private onEndGetNextRequestInLDAP365InstanceQueueDelegate As EndOperationDelegate
        
        Private onGetNextRequestInLDAP365InstanceQueueCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginDeleteRequestInLDAP365InstanceQueueDelegate As BeginOperationDelegate
        
        Private onEndDeleteRequestInLDAP365InstanceQueueDelegate As EndOperationDelegate
        
        Private onDeleteRequestInLDAP365InstanceQueueCompletedDelegate As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Event SaveConsoleDataCompleted As System.EventHandler(Of SaveConsoleDataCompletedEventArgs)
        
        '''<remarks/>
        Public Event SaveMetricsDataCompleted As System.EventHandler(Of SaveMetricsDataCompletedEventArgs)
        
        '''<remarks/>
        Public Event SaveExchangeOrgDataCompleted As System.EventHandler(Of SaveExchangeOrgDataCompletedEventArgs)
        
        '''<remarks/>
        Public Event SaveExchangeOrgData1Completed As System.EventHandler(Of SaveExchangeOrgData1CompletedEventArgs)
        
        '''<remarks/>
        Public Event SaveMigrationBatchDataCompleted As System.EventHandler(Of SaveMigrationBatchDataCompletedEventArgs)
        
        '''<remarks/>
        Public Event Generic_ReadOperationCompleted As System.EventHandler(Of Generic_ReadOperationCompletedEventArgs)
        
        '''<remarks/>
        Public Event Generic_WriteOperationCompleted As System.EventHandler(Of Generic_WriteOperationCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetMigrationBatchCompleted As System.EventHandler(Of GetMigrationBatchCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateMigrationBatchStatsCompleted As System.EventHandler(Of UpdateMigrationBatchStatsCompletedEventArgs)
        
        ''' <summary>
        ''' DebuggerStepThrough makes the debugger step over these constructors. The parameterless
        ''' form has ClientBase look up the client endpoint for the IWSMigration contract in the
        ''' application configuration; if there is no such endpoint, or more than one, construction
        ''' throws InvalidOperationException.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New()
            ' No network connection is made here; ClientBase opens the channel on the first
            ' operation call or on an explicit Open.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName selects a client endpoint element by its name attribute, which
        ''' is how one of several endpoints configured for the same contract is picked.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New(ByVal endpointConfigurationName As String)
            ' An unknown name makes ClientBase throw InvalidOperationException here, before any
            ' call is attempted.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The string remoteAddress replaces only the address of the named configuration entry;
        ''' binding and behaviors still come from configuration.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string must parse as an absolute URI when turned into an EndpointAddress,
            ' otherwise construction fails with a URI format exception.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same override as the string form, but with a ready EndpointAddress, which can also carry
        ''' an endpoint identity and address headers along with the URI.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Configuration still supplies the binding and behaviors; only the address comes from
            ' the argument.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Configuration-free form: binding and address come from code, so nothing is read from the
        ''' application configuration file, and ClientBase rejects a null binding or address with
        ''' ArgumentNullException.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Settings of the passed binding, such as timeouts and message size limits, govern
            ' every operation made through this instance, since the channel factory is built from
            ' it.
            MyBase.New(binding, remoteAddress)
        End Sub
        
    End Class
    
End Namespace
