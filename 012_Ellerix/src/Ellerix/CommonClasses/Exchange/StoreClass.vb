Namespace Ellerix.CommonClasses.Exchange

    Partial Public Class StoresClass

        Partial Public Class StoreClass

            ''' <summary>
            ''' Opens the store of an entry ID in a session. The mailbox DN, the mailbox store DN and
            ''' the SMTP address may be given; an empty mailbox DN is read from the entry ID.
            ''' </summary>
            Public Sub New(ByVal Session As Session, ByVal EntryID As MAPI33.ENTRYID, ByVal MailboxDN As String, ByVal MailboxStoreDN As String, ByVal Flags As __MAPI33__INTERNALS__.MAPISession.FLAGS, ByVal SmtpAddress As String)
                MyBase.New(True)
                thatSession = Session
                _entryID = EntryID
                _mailboxDN = MailboxDN
                _mailboxStoreDN = MailboxStoreDN
                _smtpAddress = If(SmtpAddress, "")
                SyncLock OpenStoreLocker
                    Open()
                End SyncLock
                _displayName = Me(StringTags.PR_DISPLAY_NAME_W)
                Dim provider As Byte() = Me(BinaryTags.PR_MDB_PROVIDER, 0)
                If provider IsNot Nothing Then
                    _isPublicFolderStore = provider.SequenceEqual(MAPI33.WellKnownValues.PR_MDB_PROVIDER.PublicGuid)
                    _isMailboxStore = provider.SequenceEqual(MAPI33.WellKnownValues.PR_MDB_PROVIDER.PrimaryUserGuid)
                End If
                If String.IsNullOrEmpty(_mailboxDN) AndAlso _isMailboxStore Then _mailboxDN = New MailboxEntryID(EntryID.ab).MailboxDN
                SyncLock Session._connectedStoresLocker
                    Session._connectedStores.Add(Me)
                End SyncLock
            End Sub

            ''' <summary>Opens a well-known folder; when it is missing and a name is given, creates it.
            ''' Nothing when the folder neither exists nor can be made.</summary>
            Public Function WellKnownFolder(ByVal FolderType As WellKnownFolders, ByVal FolderName As String) As FolderClass
                Dim eid As MAPI33.ENTRYID = Me.WellKnownFolderEntryID(FolderType)
                If eid Is Nothing AndAlso Not String.IsNullOrEmpty(FolderName) Then eid = Me.CreateWellKnownFolder(FolderType, FolderName)
                If eid Is Nothing Then Return Nothing
                Return New FolderClass(Me, eid, False)
            End Function

        End Class

    End Class

End Namespace
