' Stores ActiveSync settings as independent, serializable properties with no logic. The enable and
' disable flags are separate fields, so nothing here stops both from being True at once. The
' policy is kept both as a name string and as a policy object, and this class does not keep the
' two in step.
Namespace DomainObjects


    ''' <summary>
    ''' Active Sync Options and settings
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
   Public Class ActiveSyncOptions
        ''' <summary>
        ''' Boolean fields default to False, and the string and the policy object default to Nothing
        ''' until they are set.
        ''' </summary>
        Private _migrateAccountSettingsBelowFromSource As Boolean
        Private _disableActiveSyncSupportForTarget As Boolean
        Private _enableActiveSyncSupportForTarget As Boolean
        Private _activeMailboxPolicy As String
        ''' <summary>
        ''' Because the class is serializable, this field is serialized along with it, which
        ''' requires ExActiveSyncPolicy to be serializable as well.
        ''' </summary>
        Private _ActiveSynchMailboxPolicyObject As EllerixADHelperClass.EllerixADHelper.ExActiveSyncPolicy
        Private _AssignMailboxPolicy As Boolean


        ''' <summary>
        ''' gets and sets an active sync mailbox policy object. this is used for enabling active sync on user objects
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ActiveSynchMailboxPolicyObject() As EllerixADHelperClass.EllerixADHelper.ExActiveSyncPolicy
            Get
                Return _ActiveSynchMailboxPolicyObject
            End Get
            Set(ByVal value As EllerixADHelperClass.EllerixADHelper.ExActiveSyncPolicy)
                _ActiveSynchMailboxPolicyObject = value
            End Set
        End Property

        ''' <summary>
        ''' Stored flag only; nothing in this class acts on it.
        ''' </summary>
        Public Property MigrateAccountSettingsBelowFromSource() As Boolean
            Get
                Return _migrateAccountSettingsBelowFromSource
            End Get
            Set(ByVal value As Boolean)
                _migrateAccountSettingsBelowFromSource = value
            End Set
        End Property

        Public Property DisableActiveSyncSupportForTarget() As Boolean
            Get
                Return _disableActiveSyncSupportForTarget
            End Get
            Set(ByVal value As Boolean)
                _disableActiveSyncSupportForTarget = value
            End Set
        End Property

        Public Property EnableActiveSyncSupportForTarget() As Boolean
            Get
                Return _enableActiveSyncSupportForTarget
            End Get
            Set(ByVal value As Boolean)
                _enableActiveSyncSupportForTarget = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the policy as text, while ActiveSynchMailboxPolicyObject holds it as an object;
        ''' setting one does not update the other.
        ''' </summary>
        Public Property ActiveMailboxPolicy() As String

            Get
                Return _activeMailboxPolicy
            End Get
            Set(ByVal value As String)
                _activeMailboxPolicy = value
            End Set
        End Property
        ''' <summary>
        ''' Only a stored flag; whether a policy is actually assigned is decided by whatever code
        ''' reads it.
        ''' </summary>
        Public Property AssignMailboxPolicy() As Boolean
            Get
                Return _AssignMailboxPolicy
            End Get
            Set(ByVal value As Boolean)
                _AssignMailboxPolicy = value
            End Set
        End Property


    End Class
End Namespace
