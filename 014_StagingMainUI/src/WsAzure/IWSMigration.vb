' Defines the client-side WCF service contract through which the program sends SOAP request
' messages to a remote migration service and reads its replies. Every operation appears three
' times: a blocking call, a Begin method, and an End method that together form the .NET
' asynchronous programming model. All three forms of an operation carry the same Action string, so
' WCF treats them as one wire operation, and the caller chooses which form to use. Each method
' takes exactly one request wrapper object and returns one response wrapper, so parameters and
' results travel inside those message types rather than as separate arguments. A channel factory
' or generated client built on this interface turns each call into a SOAP exchange, matched on the
' service side by its Action URI.
Option Strict On
Option Explicit On


Namespace WsAzure
    
    ''' <summary>
    ''' ConfigurationName is the string an endpoint's contract setting in the application
    ''' configuration must match, and it is independent of the CLR name, which the fully qualified
    ''' types below show to be StagingMainUI.WsAzure.IWSMigration. Renaming the interface without
    ''' keeping this string leaves existing endpoint configuration unresolved.
    ''' GeneratedCodeAttribute marks the declaration as tool-produced, so regenerating the proxy
    ''' from service metadata rewrites it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WsAzure.IWSMigration")>  _
    Public Interface IWSMigration
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SaveConsoleData", ReplyAction:="http://tempuri.org/IWSMigration/SaveConsoleDataResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveConsoleData(ByVal request As StagingMainUI.WsAzure.SaveConsoleDataRequest) As StagingMainUI.WsAzure.SaveConsoleDataResponse
        
        ''' <summary>
        ''' AsyncPattern:=true tells WCF that this Begin method and the End method two lines below
        ''' are one asynchronous operation. Because its Action is identical to the blocking
        ''' SaveConsoleData above, the three methods share one wire operation. callback runs when
        ''' the reply arrives or the call fails. asyncState comes back unchanged as
        ''' IAsyncResult.AsyncState, which lets the callback find its own context.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SaveConsoleData", ReplyAction:="http://tempuri.org/IWSMigration/SaveConsoleDataResponse")>  _
        Function BeginSaveConsoleData(ByVal request As StagingMainUI.WsAzure.SaveConsoleDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' The End method carries no attribute because WCF pairs it with BeginSaveConsoleData by
        ''' the Begin/End naming convention. It must receive the IAsyncResult returned by that same
        ''' Begin call. It blocks until completion if called early, and any fault or communication
        ''' failure surfaces as an exception here rather than in the callback itself.
        ''' </summary>
        Function EndSaveConsoleData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveConsoleDataResponse
        
        ''' <summary>
        ''' The reply Action for this operation is the Action plus the suffix "Response",
        ''' ".../IWSMigration/SaveMetricsDataResponse". Editing one string without the other breaks
        ''' the request/reply match.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SaveMetricsData", ReplyAction:="http://tempuri.org/IWSMigration/SaveMetricsDataResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveMetricsData(ByVal request As StagingMainUI.WsAzure.SaveMetricsDataRequest) As StagingMainUI.WsAzure.SaveMetricsDataResponse
        
        ''' <summary>
        ''' Begin returns as soon as the request is queued for sending, so the calling thread, for
        ''' example a UI thread, is not held while the service works. EndSaveMetricsData must still
        ''' be called once to collect the response or the error.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SaveMetricsData", ReplyAction:="http://tempuri.org/IWSMigration/SaveMetricsDataResponse")>  _
        Function BeginSaveMetricsData(ByVal request As StagingMainUI.WsAzure.SaveMetricsDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSaveMetricsData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveMetricsDataResponse
        
        ''' <summary>
        ''' SaveExchangeOrgData and SaveExchangeOrgData1 below differ in their request and response
        ''' types and in their Action strings. They are therefore two separate wire operations, and
        ''' a call to one never reaches the other.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SaveExchangeOrgData", ReplyAction:="http://tempuri.org/IWSMigration/SaveExchangeOrgDataResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveExchangeOrgData(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgDataRequest) As StagingMainUI.WsAzure.SaveExchangeOrgDataResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SaveExchangeOrgData", ReplyAction:="http://tempuri.org/IWSMigration/SaveExchangeOrgDataResponse")>  _
        Function BeginSaveExchangeOrgData(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' EndSaveExchangeOrgData returns the SaveExchangeOrgDataResponse matching the request
        ''' given to BeginSaveExchangeOrgData. Passing an IAsyncResult from a different Begin method
        ''' is not a valid pairing.
        ''' </summary>
        Function EndSaveExchangeOrgData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveExchangeOrgDataResponse
        
        ''' <summary>
        ''' The "1" suffix is part of the operation name itself. It appears in the Action
        ''' ".../SaveExchangeOrgData1", in the ReplyAction ".../SaveExchangeOrgData1Response" and in
        ''' both wrapper type names. The service must expose an operation under exactly that name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SaveExchangeOrgData1", ReplyAction:="http://tempuri.org/IWSMigration/SaveExchangeOrgData1Response"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveExchangeOrgData1(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgData1Request) As StagingMainUI.WsAzure.SaveExchangeOrgData1Response
        
        ''' <summary>
        ''' Like every Begin method here, this one lacks the XmlSerializerFormat attribute that its
        ''' blocking twin carries. WCF describes the sync and async forms as one operation, so they
        ''' are expected to share one message format.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SaveExchangeOrgData1", ReplyAction:="http://tempuri.org/IWSMigration/SaveExchangeOrgData1Response")>  _
        Function BeginSaveExchangeOrgData1(ByVal request As StagingMainUI.WsAzure.SaveExchangeOrgData1Request, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSaveExchangeOrgData1(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveExchangeOrgData1Response
        
        ''' <summary>
        ''' The blocking form holds the calling thread until the reply arrives or the binding's send
        ''' timeout expires. On failure it throws, typically a FaultException for service faults or
        ''' a CommunicationException or TimeoutException for transport problems.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SaveMigrationBatchData", ReplyAction:="http://tempuri.org/IWSMigration/SaveMigrationBatchDataResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveMigrationBatchData(ByVal request As StagingMainUI.WsAzure.SaveMigrationBatchDataRequest) As StagingMainUI.WsAzure.SaveMigrationBatchDataResponse
        
        ''' <summary>
        ''' When several Begin calls are outstanding on one channel, each completes through its own
        ''' IAsyncResult. The asyncState argument is the usual way to tell the callbacks apart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SaveMigrationBatchData", ReplyAction:="http://tempuri.org/IWSMigration/SaveMigrationBatchDataResponse")>  _
        Function BeginSaveMigrationBatchData(ByVal request As StagingMainUI.WsAzure.SaveMigrationBatchDataRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSaveMigrationBatchData(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveMigrationBatchDataResponse
        
        ''' <summary>
        ''' Generic_ReadOperation and Generic_WriteOperation are the only operations with an
        ''' underscore in their names. The underscore is carried literally into the Action URI and
        ''' the wrapper type names, so it must not be normalised away when editing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/Generic_ReadOperation", ReplyAction:="http://tempuri.org/IWSMigration/Generic_ReadOperationResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Generic_ReadOperation(ByVal request As StagingMainUI.WsAzure.Generic_ReadOperationRequest) As StagingMainUI.WsAzure.Generic_ReadOperationResponse
        
        ''' <summary>
        ''' BeginGeneric_ReadOperation shares the Action ".../Generic_ReadOperation" with the
        ''' blocking form. Renaming only one of the methods while keeping the other's Action would
        ''' split them into mismatched operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/Generic_ReadOperation", ReplyAction:="http://tempuri.org/IWSMigration/Generic_ReadOperationResponse")>  _
        Function BeginGeneric_ReadOperation(ByVal request As StagingMainUI.WsAzure.Generic_ReadOperationRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGeneric_ReadOperation(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.Generic_ReadOperationResponse
        
        ''' <summary>
        ''' Reads and writes travel as distinct message types, Generic_ReadOperationRequest and
        ''' Generic_WriteOperationRequest. The shape of each call is therefore fixed by its wrapper
        ''' type and not by an argument choosing the direction.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/Generic_WriteOperation", ReplyAction:="http://tempuri.org/IWSMigration/Generic_WriteOperationResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Generic_WriteOperation(ByVal request As StagingMainUI.WsAzure.Generic_WriteOperationRequest) As StagingMainUI.WsAzure.Generic_WriteOperationResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/Generic_WriteOperation", ReplyAction:="http://tempuri.org/IWSMigration/Generic_WriteOperationResponse")>  _
        Function BeginGeneric_WriteOperation(ByVal request As StagingMainUI.WsAzure.Generic_WriteOperationRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' The response is returned only after the service has replied, so code after this call can
        ''' rely on the write having been answered or on an exception having been thrown.
        ''' </summary>
        Function EndGeneric_WriteOperation(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.Generic_WriteOperationResponse
        
        ''' <summary>
        ''' Request type names are derived as operation name + "Request", and response names as
        ''' operation name + "Response". GetMigrationBatch therefore uses GetMigrationBatchRequest
        ''' and GetMigrationBatchResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetMigrationBatch", ReplyAction:="http://tempuri.org/IWSMigration/GetMigrationBatchResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetMigrationBatch(ByVal request As StagingMainUI.WsAzure.GetMigrationBatchRequest) As StagingMainUI.WsAzure.GetMigrationBatchResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetMigrationBatch", ReplyAction:="http://tempuri.org/IWSMigration/GetMigrationBatchResponse")>  _
        Function BeginGetMigrationBatch(ByVal request As StagingMainUI.WsAzure.GetMigrationBatchRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetMigrationBatch(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetMigrationBatchResponse
        
        ''' <summary>
        ''' UpdateMigrationBatchStats is a request/reply operation, not one-way, because it has a
        ''' ReplyAction and a response type. The caller therefore waits for acknowledgement even
        ''' when the response carries no data of interest.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/UpdateMigrationBatchStats", ReplyAction:="http://tempuri.org/IWSMigration/UpdateMigrationBatchStatsResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UpdateMigrationBatchStats(ByVal request As StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest) As StagingMainUI.WsAzure.UpdateMigrationBatchStatsResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/UpdateMigrationBatchStats", ReplyAction:="http://tempuri.org/IWSMigration/UpdateMigrationBatchStatsResponse")>  _
        Function BeginUpdateMigrationBatchStats(ByVal request As StagingMainUI.WsAzure.UpdateMigrationBatchStatsRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndUpdateMigrationBatchStats(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.UpdateMigrationBatchStatsResponse
        
        ''' <summary>
        ''' In the blocking form, exceptions propagate straight to the caller of UpdateUserStatus.
        ''' In the Begin form they are deferred until EndUpdateUserStatus is called.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/UpdateUserStatus", ReplyAction:="http://tempuri.org/IWSMigration/UpdateUserStatusResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UpdateUserStatus(ByVal request As StagingMainUI.WsAzure.UpdateUserStatusRequest) As StagingMainUI.WsAzure.UpdateUserStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/UpdateUserStatus", ReplyAction:="http://tempuri.org/IWSMigration/UpdateUserStatusResponse")>  _
        Function BeginUpdateUserStatus(ByVal request As StagingMainUI.WsAzure.UpdateUserStatusRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' If EndUpdateUserStatus is never called, the outcome of the update, including any fault,
        ''' is never observed by the caller.
        ''' </summary>
        Function EndUpdateUserStatus(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.UpdateUserStatusResponse
        
        ''' <summary>
        ''' The Action segment "GetBatchesByTargetOrg" mirrors the method name exactly. Changing
        ''' capitalisation in either the Action or the ReplyAction changes the SOAP action header
        ''' the service matches on.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetBatchesByTargetOrg", ReplyAction:="http://tempuri.org/IWSMigration/GetBatchesByTargetOrgResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetBatchesByTargetOrg(ByVal request As StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest) As StagingMainUI.WsAzure.GetBatchesByTargetOrgResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetBatchesByTargetOrg", ReplyAction:="http://tempuri.org/IWSMigration/GetBatchesByTargetOrgResponse")>  _
        Function BeginGetBatchesByTargetOrg(ByVal request As StagingMainUI.WsAzure.GetBatchesByTargetOrgRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetBatchesByTargetOrg(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetBatchesByTargetOrgResponse
        
        ''' <summary>
        ''' GetAllMigrationConsoles, GetAllMigrationUsers and GetAllConsolesGUID each take a request
        ''' wrapper even though their names suggest no input. This is because every operation in
        ''' this contract is shaped as a single request message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetAllMigrationConsoles", ReplyAction:="http://tempuri.org/IWSMigration/GetAllMigrationConsolesResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetAllMigrationConsoles(ByVal request As StagingMainUI.WsAzure.GetAllMigrationConsolesRequest) As StagingMainUI.WsAzure.GetAllMigrationConsolesResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetAllMigrationConsoles", ReplyAction:="http://tempuri.org/IWSMigration/GetAllMigrationConsolesResponse")>  _
        Function BeginGetAllMigrationConsoles(ByVal request As StagingMainUI.WsAzure.GetAllMigrationConsolesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetAllMigrationConsoles(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetAllMigrationConsolesResponse
        
        ''' <summary>
        ''' A reply for a large collection is bounded by the binding's maximum received message
        ''' size. An oversized reply fails on the client with a communication error rather than
        ''' being truncated.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetAllMigrationUsers", ReplyAction:="http://tempuri.org/IWSMigration/GetAllMigrationUsersResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetAllMigrationUsers(ByVal request As StagingMainUI.WsAzure.GetAllMigrationUsersRequest) As StagingMainUI.WsAzure.GetAllMigrationUsersResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetAllMigrationUsers", ReplyAction:="http://tempuri.org/IWSMigration/GetAllMigrationUsersResponse")>  _
        Function BeginGetAllMigrationUsers(ByVal request As StagingMainUI.WsAzure.GetAllMigrationUsersRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetAllMigrationUsers(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetAllMigrationUsersResponse
        
        ''' <summary>
        ''' SendEmail and SendEmailwithAttachment are separate operations with separate Actions. The
        ''' lowercase "with" in the second name is part of its Action and type names and must be
        ''' kept as written.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SendEmail", ReplyAction:="http://tempuri.org/IWSMigration/SendEmailResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SendEmail(ByVal request As StagingMainUI.WsAzure.SendEmailRequest) As StagingMainUI.WsAzure.SendEmailResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SendEmail", ReplyAction:="http://tempuri.org/IWSMigration/SendEmailResponse")>  _
        Function BeginSendEmail(ByVal request As StagingMainUI.WsAzure.SendEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSendEmail(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SendEmailResponse
        
        ''' <summary>
        ''' An attachment is carried inside the SOAP body through SendEmailwithAttachmentRequest, so
        ''' its size counts toward the same message size limits as any other request data.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SendEmailwithAttachment", ReplyAction:="http://tempuri.org/IWSMigration/SendEmailwithAttachmentResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SendEmailwithAttachment(ByVal request As StagingMainUI.WsAzure.SendEmailwithAttachmentRequest) As StagingMainUI.WsAzure.SendEmailwithAttachmentResponse
        
        ''' <summary>
        ''' The Begin form lets an attachment upload proceed without holding the calling thread for
        ''' the full transfer time.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SendEmailwithAttachment", ReplyAction:="http://tempuri.org/IWSMigration/SendEmailwithAttachmentResponse")>  _
        Function BeginSendEmailwithAttachment(ByVal request As StagingMainUI.WsAzure.SendEmailwithAttachmentRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSendEmailwithAttachment(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SendEmailwithAttachmentResponse
        
        ''' <summary>
        ''' SetConsoleMessage writes and GetConsoleMessages below reads. They are independent
        ''' request/reply exchanges, and this contract imposes no ordering between them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SetConsoleMessage", ReplyAction:="http://tempuri.org/IWSMigration/SetConsoleMessageResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SetConsoleMessage(ByVal request As StagingMainUI.WsAzure.SetConsoleMessageRequest) As StagingMainUI.WsAzure.SetConsoleMessageResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SetConsoleMessage", ReplyAction:="http://tempuri.org/IWSMigration/SetConsoleMessageResponse")>  _
        Function BeginSetConsoleMessage(ByVal request As StagingMainUI.WsAzure.SetConsoleMessageRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSetConsoleMessage(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SetConsoleMessageResponse
        
        ''' <summary>
        ''' The reply for GetConsoleMessages reflects the state on the service at the moment of the
        ''' call. A message set through a still-pending BeginSetConsoleMessage may not yet appear in
        ''' it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetConsoleMessages", ReplyAction:="http://tempuri.org/IWSMigration/GetConsoleMessagesResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetConsoleMessages(ByVal request As StagingMainUI.WsAzure.GetConsoleMessagesRequest) As StagingMainUI.WsAzure.GetConsoleMessagesResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetConsoleMessages", ReplyAction:="http://tempuri.org/IWSMigration/GetConsoleMessagesResponse")>  _
        Function BeginGetConsoleMessages(ByVal request As StagingMainUI.WsAzure.GetConsoleMessagesRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetConsoleMessages(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetConsoleMessagesResponse
        
        ''' <summary>
        ''' "GUID" is spelled in capitals in this operation's Action and type names, unlike "Guid"
        ''' in GetOffice365OrgGuid below. Each spelling must match its own service operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetAllConsolesGUID", ReplyAction:="http://tempuri.org/IWSMigration/GetAllConsolesGUIDResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetAllConsolesGUID(ByVal request As StagingMainUI.WsAzure.GetAllConsolesGUIDRequest) As StagingMainUI.WsAzure.GetAllConsolesGUIDResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetAllConsolesGUID", ReplyAction:="http://tempuri.org/IWSMigration/GetAllConsolesGUIDResponse")>  _
        Function BeginGetAllConsolesGUID(ByVal request As StagingMainUI.WsAzure.GetAllConsolesGUIDRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetAllConsolesGUID(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetAllConsolesGUIDResponse
        
        ''' <summary>
        ''' ServiceReady follows the same request/reply shape as the rest. A failure to reach the
        ''' service shows up as an exception from this call, not as a response value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/ServiceReady", ReplyAction:="http://tempuri.org/IWSMigration/ServiceReadyResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ServiceReady(ByVal request As StagingMainUI.WsAzure.ServiceReadyRequest) As StagingMainUI.WsAzure.ServiceReadyResponse
        
        ''' <summary>
        ''' Calling BeginServiceReady with a callback lets a caller check availability without
        ''' blocking. The callback must call EndServiceReady to learn whether the exchange
        ''' succeeded.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/ServiceReady", ReplyAction:="http://tempuri.org/IWSMigration/ServiceReadyResponse")>  _
        Function BeginServiceReady(ByVal request As StagingMainUI.WsAzure.ServiceReadyRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndServiceReady(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.ServiceReadyResponse
        
        ''' <summary>
        ''' The "Do" prefix appears in the Action ".../DoSaveLicenseTransfer" and in both wrapper
        ''' types, so it is part of the operation name the service expects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/DoSaveLicenseTransfer", ReplyAction:="http://tempuri.org/IWSMigration/DoSaveLicenseTransferResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function DoSaveLicenseTransfer(ByVal request As StagingMainUI.WsAzure.DoSaveLicenseTransferRequest) As StagingMainUI.WsAzure.DoSaveLicenseTransferResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/DoSaveLicenseTransfer", ReplyAction:="http://tempuri.org/IWSMigration/DoSaveLicenseTransferResponse")>  _
        Function BeginDoSaveLicenseTransfer(ByVal request As StagingMainUI.WsAzure.DoSaveLicenseTransferRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndDoSaveLicenseTransfer(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DoSaveLicenseTransferResponse
        
        ''' <summary>
        ''' Because the operation name already ends in "Request", the derived wrapper type name
        ''' doubles the word: "CheckForPendingLicenseRequest" + "Request" gives
        ''' CheckForPendingLicenseRequestRequest. The same rule produces DeleteLicenseRequestRequest
        ''' and SaveNewLDAPInstanceRequestRequest.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/CheckForPendingLicenseRequest", ReplyAction:="http://tempuri.org/IWSMigration/CheckForPendingLicenseRequestResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CheckForPendingLicenseRequest(ByVal request As StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest) As StagingMainUI.WsAzure.CheckForPendingLicenseRequestResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/CheckForPendingLicenseRequest", ReplyAction:="http://tempuri.org/IWSMigration/CheckForPendingLicenseRequestResponse")>  _
        Function BeginCheckForPendingLicenseRequest(ByVal request As StagingMainUI.WsAzure.CheckForPendingLicenseRequestRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' EndCheckForPendingLicenseRequest returns a CheckForPendingLicenseRequestResponse, which
        ''' ends in a single "Response" because only the operation name is suffixed.
        ''' </summary>
        Function EndCheckForPendingLicenseRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.CheckForPendingLicenseRequestResponse
        
        ''' <summary>
        ''' The ReplyAction here is ".../DeleteLicenseRequestResponse", formed by appending
        ''' "Response" to the full operation name "DeleteLicenseRequest".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/DeleteLicenseRequest", ReplyAction:="http://tempuri.org/IWSMigration/DeleteLicenseRequestResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function DeleteLicenseRequest(ByVal request As StagingMainUI.WsAzure.DeleteLicenseRequestRequest) As StagingMainUI.WsAzure.DeleteLicenseRequestResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/DeleteLicenseRequest", ReplyAction:="http://tempuri.org/IWSMigration/DeleteLicenseRequestResponse")>  _
        Function BeginDeleteLicenseRequest(ByVal request As StagingMainUI.WsAzure.DeleteLicenseRequestRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndDeleteLicenseRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DeleteLicenseRequestResponse
        
        ''' <summary>
        ''' GetOffice365OrgName, GetOffice365OrgGuid and GetOffice365OrgDetails are three separate
        ''' round trips. A caller needing all three values pays three request/reply exchanges,
        ''' unless the details response already contains them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetOffice365OrgName", ReplyAction:="http://tempuri.org/IWSMigration/GetOffice365OrgNameResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetOffice365OrgName(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgNameRequest) As StagingMainUI.WsAzure.GetOffice365OrgNameResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetOffice365OrgName", ReplyAction:="http://tempuri.org/IWSMigration/GetOffice365OrgNameResponse")>  _
        Function BeginGetOffice365OrgName(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgNameRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetOffice365OrgName(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetOffice365OrgNameResponse
        
        ''' <summary>
        ''' The Action uses "Guid" in mixed case. Like the rest of the Action string, it is compared
        ''' exactly with the service's value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetOffice365OrgGuid", ReplyAction:="http://tempuri.org/IWSMigration/GetOffice365OrgGuidResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetOffice365OrgGuid(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgGuidRequest) As StagingMainUI.WsAzure.GetOffice365OrgGuidResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetOffice365OrgGuid", ReplyAction:="http://tempuri.org/IWSMigration/GetOffice365OrgGuidResponse")>  _
        Function BeginGetOffice365OrgGuid(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgGuidRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetOffice365OrgGuid(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetOffice365OrgGuidResponse
        
        ''' <summary>
        ''' As with every operation here, the XmlSerializer maps the response's public members by
        ''' name. A field the service returns that the response type lacks is ignored rather than
        ''' raising an error.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetOffice365OrgDetails", ReplyAction:="http://tempuri.org/IWSMigration/GetOffice365OrgDetailsResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetOffice365OrgDetails(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest) As StagingMainUI.WsAzure.GetOffice365OrgDetailsResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetOffice365OrgDetails", ReplyAction:="http://tempuri.org/IWSMigration/GetOffice365OrgDetailsResponse")>  _
        Function BeginGetOffice365OrgDetails(ByVal request As StagingMainUI.WsAzure.GetOffice365OrgDetailsRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetOffice365OrgDetails(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetOffice365OrgDetailsResponse
        
        ''' <summary>
        ''' The ReplyAction for this operation is ".../SaveNewLDAPInstanceRequestResponse", the
        ''' operation name "SaveNewLDAPInstanceRequest" plus "Response".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/SaveNewLDAPInstanceRequest", ReplyAction:="http://tempuri.org/IWSMigration/SaveNewLDAPInstanceRequestResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveNewLDAPInstanceRequest(ByVal request As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest) As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/SaveNewLDAPInstanceRequest", ReplyAction:="http://tempuri.org/IWSMigration/SaveNewLDAPInstanceRequestResponse")>  _
        Function BeginSaveNewLDAPInstanceRequest(ByVal request As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSaveNewLDAPInstanceRequest(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.SaveNewLDAPInstanceRequestResponse
        
        ''' <summary>
        ''' "LDAP365" is written as one segment in this operation's name and in
        ''' DeleteRequestInLDAP365InstanceQueue below. That differs from the "LDAPInstance" used by
        ''' SaveNewLDAPInstanceRequest, and each name must match the service exactly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/GetNextRequestInLDAP365InstanceQueue", ReplyAction:="http://tempuri.org/IWSMigration/GetNextRequestInLDAP365InstanceQueueResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetNextRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest) As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueResponse
        
        ''' <summary>
        ''' The Begin form suits polling for the next queued request from a timer or background
        ''' loop, since each poll then returns immediately and completes in the callback.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/GetNextRequestInLDAP365InstanceQueue", ReplyAction:="http://tempuri.org/IWSMigration/GetNextRequestInLDAP365InstanceQueueResponse")>  _
        Function BeginGetNextRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetNextRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.GetNextRequestInLDAP365InstanceQueueResponse
        
        ''' <summary>
        ''' DeleteRequestInLDAP365InstanceQueue is a separate exchange from
        ''' GetNextRequestInLDAP365InstanceQueue. If the two are used together, nothing in this
        ''' contract makes the read and the delete a single atomic step.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWSMigration/DeleteRequestInLDAP365InstanceQueue", ReplyAction:="http://tempuri.org/IWSMigration/DeleteRequestInLDAP365InstanceQueueResponse"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function DeleteRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest) As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/IWSMigration/DeleteRequestInLDAP365InstanceQueue", ReplyAction:="http://tempuri.org/IWSMigration/DeleteRequestInLDAP365InstanceQueueResponse")>  _
        Function BeginDeleteRequestInLDAP365InstanceQueue(ByVal request As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' EndDeleteRequestInLDAP365InstanceQueue is the last member of the contract. Any operation
        ''' added after it needs its own sync attribute set, its own AsyncPattern Begin method and a
        ''' matching End method to stay consistent with the other 28 operations.
        ''' </summary>
        Function EndDeleteRequestInLDAP365InstanceQueue(ByVal result As System.IAsyncResult) As StagingMainUI.WsAzure.DeleteRequestInLDAP365InstanceQueueResponse
    End Interface
    
End Namespace
