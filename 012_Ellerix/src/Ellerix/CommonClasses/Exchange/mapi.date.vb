' Names MAPI property tags of type PT_SYSTIME (0x0040), which identify date and time properties.
' Each value packs a 16-bit property ID into its high half and the type 0x0040 into its low half,
' so masking a tag with the PR_Date value leaves the type. Two naming sets, PR_ and ptag, share
' many numeric values, so several names often map to one tag.
Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>
    ''' The underlying type is Long because some tags, the PR_EMS_AB group among them, exceed
    ''' Int32.MaxValue (2147483647). A 32-bit signed enum could not hold them. Converting to a
    ''' 32-bit API tag therefore needs an explicit unsigned or unchecked conversion.
    ''' </summary>
    Public Enum DateTags As Long
    ' The type part of a date tag (PT_SYSTIME), used as a mask.
    PR_Date = &H40
        ''' <summary>
        ''' PR_LAST_VERB_EXECUTION_TIME and ptagLastVerbExecutionTime have this same value. Because
        ''' .NET enums allow duplicate values, ToString or Enum.GetName on this number may return
        ''' any of those names. Code should compare numeric values, not names.
        ''' </summary>
        PR_ACTION_DATE = 276955200
        PR_ARRIVAL_TIME = 1717502016
        PR_BACKFILL_TIMEOUT = 1727004736
        PR_BIRTHDAY = 977403968 '3a420040
        PR_CAL_END_TIME = 281280576
        PR_CAL_RECURRING_ID = 281346112
        PR_CAL_REMINDER_NEXT_TIME = 281673792
        PR_CAL_START_TIME = 281215040
        PR_CHECK_IN_TIME = 1065549888
        PR_CLIENT_SUBMIT_TIME = 3735616 '00390040h
        PR_CONNECT_TIME = 1723859008
        ''' <summary>
        ''' Worked decoding: 805765184 is 0x30070040. That splits into ID 0x3007 (12295) and type
        ''' 0x0040, since 12295 * 65536 + 64 = 805765184.
        ''' </summary>
        PR_CREATION_TIME = 805765184 '3007 0040
        PR_DATE_DISCOVERED_ABSENT_IN_DS = 1728577600
        PR_DC_SEC_BUTTONS = 2094661696
        PR_DEFERRED_DELIVERY_TIME = 983104
        PR_DEFERRED_SEND_TIME = 1072627776 '3FEF0040
        PR_DELETE_TIME = 241565760
        PR_DELETED_ON = 1720647744
        PR_DELIVER_TIME = 1048640
        ''' <summary>
        ''' 2155675712 is 0x807D0040. It is above Int32.MaxValue, which is why the enum is declared
        ''' As Long. The low half is still the 0x0040 type.
        ''' </summary>
        PR_EMS_AB_DXA_CONF_REQ_TIME = 2155675712
        PR_EMS_AB_DXA_IMP_SEQ_TIME = 2156134464
        PR_EMS_AB_DXA_REQ_SEQ_TIME = 2157379648
        PR_EMS_AB_DXA_SVR_SEQ_TIME = 2157641792
        PR_EMS_AB_DXA_TEMPLATE_TIMESTAMP = 2157903936
        PR_EMS_AB_EXPIRATION_TIME = 2150105152
        PR_EMS_AB_GWART_LAST_MODIFIED = 2159280192
        PR_EMS_AB_PROMO_EXPIRATION = 2176974912
        PR_EMS_AB_SPACE_LAST_COMPUTED = 2167996480
        PR_END_DATE = 6357056 '00610040h
        PR_EXCEPTION_ENDTIME = 2147221568
        PR_EXCEPTION_STARTTIME = 2147156032
        PR_EXPAND_BEGIN_TIME = 907542592
        PR_EXPAND_END_TIME = 907608128
        PR_EXPANDED_BEGIN_TIME = 907673664
        PR_EXPANDED_END_TIME = 907739200
        PR_EXPIRY_TIME = 1376320
        PR_FLAG_COMPLETE = 277938240
        PR_FREEBUSY_LAST_MODIFIED = 1751646272
        PR_IMAP_INTERNAL_DATE = 1710555200 'imap_internal_date
        PR_LAST_ACCESS_TIME = 1722351680
        PR_LAST_DATA_RECEIVAL_TIME = 1727856704
        PR_LAST_FULL_BACKUP = 1719992384
        PR_LAST_LOGOFF_TIME = 1721958464
        PR_LAST_LOGON_ATTEMPT = 1038942272
        PR_LAST_LOGON_TIME = 1721892928
        PR_LAST_MODIFICATION_TIME = 805830720
        PR_LAST_OP_TIME = 1725890624
        PR_LAST_VERB_EXECUTION_TIME = 276955200
        PR_LATEST_DELIVERY_TIME = 1638464
        PR_LOCAL_COMMIT_TIME = 1728643136
        PR_LOCAL_COMMIT_TIME_MAX = 1728708672
        PR_LOCK_EXPIRY_TIME = 940179520
        PR_LOGON_TIME = 1724645440
        PR_MAILBEAT_REPLY_PROCESSED = 1745420352
        PR_MAILBEAT_REPLY_RECEIVED = 1745354816
        PR_MAILBEAT_REPLY_SENT = 1745223744
        PR_MAILBEAT_REPLY_SUBMIT = 1745289280
        PR_MAILBEAT_REQUEST_PROCESSED = 1745092672
        PR_MAILBEAT_REQUEST_RECEIVED = 1745027136
        PR_MAILBEAT_REQUEST_SENT = 1744896064
        PR_MAILBEAT_REQUEST_SUBMIT = 1744961600
        PR_MESSAGE_DELIVERY_TIME = 235274304 '0E060040
        PR_MM_EXTENDED_AUTH_INFO = 1879638080
        PR_MSG_FOLD_TIME = 1716781120
        PR_NEXT_BACKFILL_TIME = 1726349376
        PR_NEXT_BROADCAST_TIME = 1726283840
        PR_NTSD_MODIFICATION_TIME = 1070989376
        PR_OLDEST_DELETED_ON = 1715601472
        PR_ORIGINAL_DELIVERY_TIME = 5570624
        PR_ORIGINAL_SUBMIT_TIME = 5111872
        PR_PROVIDER_SUBMIT_TIME = 4718656 '00480040h
        PR_RECEIPT_TIME = 2752576
        PR_REPLY_TIME = 3145792
        PR_REPORT_TIME = 3276864
        ''' <summary>
        ''' This value repeats PR_BACKFILL_TIMEOUT. Reverse lookup from the number cannot tell the
        ''' two names apart.
        ''' </summary>
        PR_RMQ_TIMEOUT = 1727004736
        PR_RMQ_XMIT_TIME = 1727070272
        PR_SCRIPT_LAST_MOD_TIME = 1896349760
        PR_START_DATE = 6291520 '00600040h
        PR_STATUS_SEND_TIME = 1726152768
        PR_WEDDING_ANNIVERSARY = 977338432

        ''' <summary>
        ''' The ptag names form a second set over the same kind of tags. Many of them equal a PR_
        ''' member above, for example ptagArrivalTime and PR_ARRIVAL_TIME. Adding a member with an
        ''' existing value creates another alias, not a new tag.
        ''' </summary>
        ptagArrivalTime = 1717502016
        ptagAttachCreationTime = 1740701760
        ptagAttachLastModificationTime = 1740767296
        ptagCALDue = 281608256
        ptagCALEndTime = 281280576
        ptagCALRecurringId = 281346112
        ptagCALReminderNextTime = 281673792
        ptagCALStartTime = 281215040
        ptagCheckInTime = 1065549888
        ptagCreationTime = 805765184 '0x30070040
        ptagDateDiscoveredAbsentInDS = 1745616960
        ptagDeferredDeliveryTime = 983104 '0xf0040
        ptagDeferredSendTime = 1072627776 '0x3FEF0040
        ptagDeletedOn = 1720647744
        ptagDeleteTime = 241565760
        ptagDeliverTime = 1048640 '0x100040
        ptagEventCreatedTime = 1745813568
        ptagEventTime = 1741094976
        ptagEventWMCreatedTime = 1746337856
        ptagExpiryTime = 1376320 '0x150040
        ptagFtBackfillExpiry = 1742078016
        ptagFtCn = 805830720 '0x30080040
        ''' <summary>
        ''' This value is the same as ptagFtBackfillExpiry. Both names resolve to one tag.
        ''' </summary>
        ptagFtExpiry = 1742078016
        ptagFtFolderWideExpiry = 1742143552
        ptagFtLastBackfill = 1742798912
        ptagFtLastLogoffTime = 1721958464
        ptagFtLastLogonTime = 1721892928
        ptagFtLastUsed = 1737031744
        ptagFtSend = 1742012480
        ptagFtSendStatus = 1741881408
        ptagFtSyncDs = 1738408000
        ptagFtTimeout = 1741946944
        ''' <summary>
        ''' This value repeats ptagFtLastBackfill. The two members are interchangeable when compared
        ''' numerically.
        ''' </summary>
        ptagFtUnused = 1742798912
        ptagHierRev = 1082261568
        ptagImapInternalDate = 1710555200
        ptagIndexDeleteTime = 241565760
        ptagLastAccessTime = 1722351680
        ptagLastFullBackup = 1719992384
        ptagLastModificationTime = 805830720 '0x30080040
        ptagLastVerbExecutionTime = 276955200
        ptagLatestDeliveryTime = 1638464 '0x190040
        ptagLocalCommitTime = 1728643136
        ptagLocalCommitTimeMax = 1728708672
        ptagLockExpiryTime = 940179520
        ''' <summary>
        ''' This value equals ptagCreationTime (0x30070040), so reading either name fetches the same
        ''' property.
        ''' </summary>
        ptagLockTime = 805765184 '0x30070040
        ptagMsgDeliveryTime = 235274304 '0xE060040 
        ptagMsgFoldTime = 1716781120
        ptagNTSDModificationTime = 1070989376
        ptagOldestDeletedOn = 1715601472
        ptagOriginalDeliveryTime = 5570624 '0x550040
        ptagOriginalSubmitTime = 5111872 '0x4E0040
        ptagPerUserLastMod = 1741750336
        ptagProviderSubmitTime = 4718656 '0x480040
        ptagReceiptTime = 2752576 '0x2A0040
        ptagRecipientKey = 1742929984
        ptagReportTime = 3276864 '0x320040
        ptagRetryTime = 1746796608
        ptagStartTime = 1746600000
        ptagSubmitTime = 3735616 '0x390040
        ptagTransmissionTime = 1742864448
        ''' <summary>
        ''' ptagIndexDeleteTime, ptagViewDeleteTime, ptagDeleteTime and PR_DELETE_TIME all hold
        ''' 241565760 (0x0E660040). All four address one property.
        ''' </summary>
        ptagViewDeleteTime = 241565760
    End Enum

End Namespace
