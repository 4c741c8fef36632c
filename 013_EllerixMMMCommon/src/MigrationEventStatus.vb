Imports Infragistics.Win.UltraWinListView
Imports Ellerix.MMMCommon.EllerixADHelperClass.EllerixADHelper


''' <summary>
''' This class is designated as a place to hold the data we obtain status wise from Tasks
''' With a special tag called "HasExtendedData" which is set to FALSE by default
''' When the data is set using the tag, the flag "HasExtendedData" is set to true 
''' This special property is to specify if cloud tasks have information that has detailed
''' estimations of items that need to be processed
''' IMPORTANT: While implementing the tag property, the tag cannot be set to nothing, in the
''' the setter call to the property, therefor hide the variable assigned to the tag from 
''' intellisense, you may want to display this as a widget property, but I have hidden that for 
''' future flexibility</summary>
''' <remarks></remarks>
Public Class MigrationEventStatus

    ''' <summary>
    ''' Values are explicit and not consecutive. A new member needs a number not already used.
    ''' </summary>
    Public Enum StatusEventType
        migError = 1
        Ignore = 0
        MigrationFailed = 5 ' Used to delete mailbox
        MigrationFailed_WithRollBack = 6
        MigrationCompleted = 7
        MigrationStatus = 8 ' Used to get status
        MailboxNotReady = 9
        Ex2007EnvironmentNotReadyForMailbox = 10
        MailboxDataCompleted = 15
        SkippedMessage = 20
        NoLicenses = 128
        RemotePowerShellNotReady = 434
        TargetMailboxLimitReached = 444
        SYNC_SkippedPreviouslyCopiedItem = 32792
        SYNC_UpdatedPreviouslyCopiedItem = 32793
        SYNC_DeletedPreviouslyCopiedItem = 32794
        SYNC_ItemCopyFailed = 32795
        SYNC_ItemSyncStarted = 32796
        SYNC_ItemSyncProgress = 32797
        SYNC_ItemSyncCompleted = 32798
        SYNC_FolderSyncStarting = 32799
        SYNC_FolderSyncProgress = 32800
        SYNC_FolderSyncCompleted = 32801

        MigrationFailed_SourceFolderLanguageUndetermined = 32802 'Migration halted. 


        'UI Script Driven Events
        MigrationCanceledByScript = 32803


    End Enum

    ''' <summary>
    ''' Defaults to Ignore (0).
    ''' </summary>
    Public StatusType As MigrationEventStatus.StatusEventType = StatusEventType.Ignore
    Public Status As String = String.Empty
    Public User_Details As MigUserInfo = Nothing
    Public HasError As Boolean = False
    Public Errors As MigErrors = Nothing
    Private _Tag As Object = Nothing
    Public HasExtendedData As Boolean = False 'If has extended Data then Display("Sync Data")
    'Addition Such as Exchange DN, TaskManagement task Name etc
    Public Sub ClearData()
    End Sub

    Public Property Tag() As Object
        Get
            Return _Tag
        End Get
        Set(ByVal value As Object)
            ' Assigning Nothing is ignored, so the old tag stays and HasExtendedData keeps its
            ' value. Once it is True, this class never sets it back to False.
            If Not value Is Nothing Then
                _Tag = value
                HasExtendedData = True
            Else

            End If
        End Set
    End Property

    Public Class MigErrors
        Public Error_ex As Exception
        ''' <summary>
        ''' Not created by the constructor, so AllErrors is Nothing until it is assigned.
        ''' </summary>
        Public AllErrors As List(Of Exception)
    End Class

    Public Class MigUserInfo
        Public UserDisplayName As String
        Public UserSourceDN As String
        Public TotalMessages As Integer
        Public TotalMailboxSize As Integer
        Public TargetUserLegacyExchangeDN As String
        Public TargetServerLegacyExchangeDN As String
        Public SourceUserLegacyExchangeDN As String
        Public SourceServerLegacyExchangeDN As String
    End Class

    ''' <summary>
    ''' Creates User_Details and Errors so that new instances start with both non-null.
    ''' </summary>
    Public Sub New()

        User_Details = New MigUserInfo
        Errors = New MigErrors
    End Sub
End Class
