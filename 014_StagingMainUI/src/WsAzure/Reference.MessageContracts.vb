' Message contracts (request and response wrappers) of the IWSMigration operations that the
' service reference lacks: the members each WSMigrationClient wrapper fills and reads.
Namespace WsAzure

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveConsoleDataResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SaveConsoleDataResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public SaveConsoleDataResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveMetricsDataResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SaveMetricsDataResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public SaveMetricsDataResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveExchangeOrgDataResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SaveExchangeOrgDataResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public SaveExchangeOrgDataResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveExchangeOrgData1Response", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SaveExchangeOrgData1Response
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public SaveExchangeOrgData1Result As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveMigrationBatchDataResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SaveMigrationBatchDataResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public SaveMigrationBatchDataResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="Generic_ReadOperationResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class Generic_ReadOperationResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Generic_ReadOperationResult As Boolean
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public data() As ArrayOfKeyValueOfstringanyTypeKeyValueOfstringanyType
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="Generic_WriteOperationResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class Generic_WriteOperationResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public Generic_WriteOperationResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetMigrationBatchResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetMigrationBatchResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetMigrationBatchResult As MigrationBatchInfo
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="UpdateMigrationBatchStatsResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class UpdateMigrationBatchStatsResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public UpdateMigrationBatchStatsResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="UpdateUserStatusResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class UpdateUserStatusResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public UpdateUserStatusResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetBatchesByTargetOrgResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetBatchesByTargetOrgResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetBatchesByTargetOrgResult As SQLBatchData
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetAllMigrationConsoles", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetAllMigrationConsolesRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetAllMigrationConsolesResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetAllMigrationConsolesResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetAllMigrationConsolesResult As SQLMigrationConsoles
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetAllMigrationUsers", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetAllMigrationUsersRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetAllMigrationUsersResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetAllMigrationUsersResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetAllMigrationUsersResult As DsMigrationDB.MigrationUsersDataTable
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SendEmail", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SendEmailRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Message As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Subject As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Tolist() As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public CcList() As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public BccList() As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6)> _
        Public IsHTML As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SendEmailResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SendEmailResponse
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SendEmailwithAttachment", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SendEmailwithAttachmentRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Message As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public subject As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Attachment() As Byte
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public AttachmentName As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Tolist() As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public CcList() As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=7), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public BccList() As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=8)> _
        Public IsHTML As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SendEmailwithAttachmentResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SendEmailwithAttachmentResponse
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SetConsoleMessage", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SetConsoleMessageRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Message As ConsoleMessage
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SetConsoleMessageResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SetConsoleMessageResponse
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetConsoleMessages", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetConsoleMessagesRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public OrgGuid As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetConsoleMessagesResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetConsoleMessagesResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetConsoleMessagesResult() As ConsoleMessage
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetAllConsolesGUID", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetAllConsolesGUIDRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetAllConsolesGUIDResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetAllConsolesGUIDResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetAllConsolesGUIDResult As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="ServiceReady", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class ServiceReadyRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="ServiceReadyResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class ServiceReadyResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public ServiceReadyResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="DoSaveLicenseTransfer", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class DoSaveLicenseTransferRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public SharedKey As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public MacID As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Description As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public password As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public data As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public emailaddress As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public HostName As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="DoSaveLicenseTransferResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class DoSaveLicenseTransferResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public DoSaveLicenseTransferResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="CheckForPendingLicenseRequestResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class CheckForPendingLicenseRequestResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public CheckForPendingLicenseRequestResult() As LicenseTransfer
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="DeleteLicenseRequestResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class DeleteLicenseRequestResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public DeleteLicenseRequestResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetOffice365OrgNameResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetOffice365OrgNameResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetOffice365OrgNameResult As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetOffice365OrgGuidResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetOffice365OrgGuidResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetOffice365OrgGuidResult As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetOffice365OrgDetailsResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetOffice365OrgDetailsResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetOffice365OrgDetailsResult As Office365OrgInfo
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="SaveNewLDAPInstanceRequestResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class SaveNewLDAPInstanceRequestResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)> _
        Public SaveNewLDAPInstanceRequestResult As Boolean
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetNextRequestInLDAP365InstanceQueue", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetNextRequestInLDAP365InstanceQueueRequest
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sharedKey As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="GetNextRequestInLDAP365InstanceQueueResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class GetNextRequestInLDAP365InstanceQueueResponse
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public GetNextRequestInLDAP365InstanceQueueResult As LDAP365InstanceRequest
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="DeleteRequestInLDAP365InstanceQueueResponse", WrapperNamespace:="http://tempuri.org/")>  _
    Partial Public Class DeleteRequestInLDAP365InstanceQueueResponse
    End Class

End Namespace
