' Declares the completion events of a WCF client proxy for the IWSMigration contract, covering
' user status, batch and console lookups, email, console messages, license transfer requests,
' Office 365 organization queries and an LDAP instance queue. Callers subscribe here, and most
' events deliver their own typed args.
Option Strict On
Option Explicit On


Namespace WsAzure
    
    Partial Public Class WSMigrationClient
        Inherits System.ServiceModel.ClientBase(Of StagingMainUI.WsAzure.IWSMigration)
        Implements StagingMainUI.WsAzure.IWSMigration
        
        Public Event UpdateUserStatusCompleted As System.EventHandler(Of UpdateUserStatusCompletedEventArgs)
        
        Public Event GetBatchesByTargetOrgCompleted As System.EventHandler(Of GetBatchesByTargetOrgCompletedEventArgs)
        
        Public Event GetAllMigrationConsolesCompleted As System.EventHandler(Of GetAllMigrationConsolesCompletedEventArgs)
        
        Public Event GetAllMigrationUsersCompleted As System.EventHandler(Of GetAllMigrationUsersCompletedEventArgs)
        
        ''' <summary>
        ''' AsyncCompletedEventArgs carries only Error, Cancelled and UserState, so handlers get no
        ''' return value and must check Error to detect a failed send.
        ''' </summary>
        Public Event SendEmailCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)
        
        ''' <summary>
        ''' Shares its args type with SendEmailCompleted, so one handler method can serve both.
        ''' </summary>
        Public Event SendEmailwithAttachmentCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)
        
        ''' <summary>
        ''' Likewise reports only success, failure or cancellation.
        ''' </summary>
        Public Event SetConsoleMessageCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)
        
        Public Event GetConsoleMessagesCompleted As System.EventHandler(Of GetConsoleMessagesCompletedEventArgs)
        
        Public Event GetAllConsolesGUIDCompleted As System.EventHandler(Of GetAllConsolesGUIDCompletedEventArgs)
        
        Public Event ServiceReadyCompleted As System.EventHandler(Of ServiceReadyCompletedEventArgs)
        
        Public Event DoSaveLicenseTransferCompleted As System.EventHandler(Of DoSaveLicenseTransferCompletedEventArgs)
        
        Public Event CheckForPendingLicenseRequestCompleted As System.EventHandler(Of CheckForPendingLicenseRequestCompletedEventArgs)
        
        Public Event DeleteLicenseRequestCompleted As System.EventHandler(Of DeleteLicenseRequestCompletedEventArgs)
        
        Public Event GetOffice365OrgNameCompleted As System.EventHandler(Of GetOffice365OrgNameCompletedEventArgs)
        
        Public Event GetOffice365OrgGuidCompleted As System.EventHandler(Of GetOffice365OrgGuidCompletedEventArgs)
        
        Public Event GetOffice365OrgDetailsCompleted As System.EventHandler(Of GetOffice365OrgDetailsCompletedEventArgs)
        
        Public Event SaveNewLDAPInstanceRequestCompleted As System.EventHandler(Of SaveNewLDAPInstanceRequestCompletedEventArgs)
        
        ''' <summary>
        ''' The client keeps a reference to each attached handler, so subscribers should detach with
        ''' RemoveHandler when discarded.
        ''' </summary>
        Public Event GetNextRequestInLDAP365InstanceQueueCompleted As System.EventHandler(Of GetNextRequestInLDAP365InstanceQueueCompletedEventArgs)
        
    End Class
    
End Namespace
