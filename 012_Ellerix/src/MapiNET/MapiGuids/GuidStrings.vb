Namespace MapiNET.MapiGuids

    ''' <summary>
    ''' Friend makes these visible only inside this assembly. The strings are meant for New
    ''' Guid(...), and Guid parsing ignores hex case, so the mixed case here parses the same.
    ''' </summary>
    Friend Module GuidStrings
        ' |---------------------|
        ' |     IUnknown        |
        ' |---------------------|
        Public Const IID_IUnknown_STR As String = "00000000-0000-0000-C000-000000000046"



        ' |---------------------|
        ' | Capone Generic GUIDs|
        ' |---------------------|
        Public Const IID_Capone_Prof_STR As String = "00020D0A-0000-0000-C000-000000000046"
        ''' <summary>
        ''' Like most MAPI IIDs here, this one shares the tail -0000-0000-C000-000000000046 and
        ''' differs only in its first group. A typo in that group names a different interface
        ''' without raising any error.
        ''' </summary>
        Public Const IID_MailMessage_STR As String = "00020D0B-0000-0000-C000-000000000046"

        ' |---------------------|
        ' |    Core MAPI GUIDs  |
        ' |---------------------|
        Public Const IID_IMAPISession_STR As String = "00020300-0000-0000-c000-000000000046"
        Public Const IID_IMAPITable_STR As String = "00020301-0000-0000-c000-000000000046"
        Public Const IID_IMAPIAdviseSink_STR As String = "00020302-0000-0000-c000-000000000046"
        Public Const IID_IMAPIControl_STR As String = "0002031B-0000-0000-c000-000000000046"
        Public Const IID_IProfAdmin_STR As String = "0002031C-0000-0000-c000-000000000046"
        Public Const IID_IMsgServiceAdmin_STR As String = "0002031D-0000-0000-c000-000000000046"
        ''' <summary>
        ''' This must stay equal to the Guid attribute on IMsgServiceAdmin2 in adminIntf.vb.
        ''' </summary>
        Public Const IID_IMsgServiceAdmin2_STR As String = "00020387-0000-0000-c000-000000000046"
        Public Const IID_IProviderAdmin_STR As String = "00020325-0000-0000-c000-000000000046"
        Public Const IID_IMAPIProgress_STR As String = "0002031F-0000-0000-c000-000000000046"
        Public Const IID_IMAPIPropData_STR As String = "0002031A-0000-0000-c000-000000000046"
        Public Const IID_IMAPIProp_STR As String = "00020303-0000-0000-c000-000000000046"
        Public Const IID_IProfSect_STR As String = "00020304-0000-0000-c000-000000000046"
        Public Const IID_IMAPIStatus_STR As String = "00020305-0000-0000-c000-000000000046"
        Public Const IID_IMsgStore_STR As String = "00020306-0000-0000-c000-000000000046"
        Public Const IID_IMessage_STR As String = "00020307-0000-0000-c000-000000000046"
        Public Const IID_IAttachment_STR As String = "00020308-0000-0000-c000-000000000046"
        Public Const IID_IAddrBook_STR As String = "00020309-0000-0000-c000-000000000046"
        Public Const IID_IMailUser_STR As String = "0002030A-0000-0000-c000-000000000046"
        ''' <summary>
        ''' IMalloc, ILockBytes, IEnumSTATSTG, IStream and IStorage are standard COM interfaces
        ''' rather than MAPI ones. Their first group begins with 0000000.
        ''' </summary>
        Public Const IID_IMalloc_STR As String = "00000002-0000-0000-C000-000000000046"
        Public Const IID_IMAPIContainer_STR As String = "0002030B-0000-0000-c000-000000000046"
        Public Const IID_IMAPIFolder_STR As String = "0002030C-0000-0000-c000-000000000046"
        Public Const IID_IABContainer_STR As String = "0002030D-0000-0000-c000-000000000046"
        Public Const IID_IDistList_STR As String = "0002030E-0000-0000-c000-000000000046"
        Public Const IID_IMAPISupport_STR As String = "0002030F-0000-0000-c000-000000000046"
        Public Const IID_IMSProvider_STR As String = "00020310-0000-0000-c000-000000000046"
        Public Const IID_IABProvider_STR As String = "00020311-0000-0000-c000-000000000046"
        Public Const IID_IXPProvider_STR As String = "00020312-0000-0000-c000-000000000046"
        Public Const IID_IMSLogon_STR As String = "00020313-0000-0000-c000-000000000046"
        Public Const IID_IABLogon_STR As String = "00020314-0000-0000-c000-000000000046"
        Public Const IID_IXPLogon_STR As String = "00020315-0000-0000-c000-000000000046"
        Public Const IID_IMAPITableData_STR As String = "00020316-0000-0000-c000-000000000046"
        Public Const IID_IMAPISpoolerInit_STR As String = "00020317-0000-0000-c000-000000000046"
        Public Const IID_IMAPISpoolerSession_STR As String = "00020318-0000-0000-c000-000000000046"
        Public Const IID_ITNEF_STR As String = "00020319-0000-0000-c000-000000000046"
        Public Const IID_ISpoolerHook_STR As String = "00020320-0000-0000-c000-000000000046"
        Public Const IID_IMAPISpoolerService_STR As String = "0002031E-0000-0000-c000-000000000046"
        Public Const IID_IMAPIViewContext_STR As String = "00020321-0000-0000-c000-000000000046"
        Public Const IID_IMAPIFormMgr_STR As String = "00020322-0000-0000-c000-000000000046"
        Public Const IID_IEnumMAPIFormProp_STR As String = "00020323-0000-0000-c000-000000000046"
        Public Const IID_ILockBytes_STR As String = "0000000a-0000-0000-C000-000000000046"
        Public Const IID_IEnumSTATSTG_STR As String = "0000000D-0000-0000-C000-000000000046"
        Public Const IID_IMAPIFormInfo_STR As String = "00020324-0000-0000-c000-000000000046"
        Public Const IID_IMAPIForm_STR As String = "00020327-0000-0000-c000-000000000046"
        ''' <summary>
        ''' PS_ entries are property-set GUIDs for named properties, not interface IDs, so
        ''' QueryInterface finds no interface for them.
        ''' </summary>
        Public Const PS_MAPI_STR As String = "00020328-0000-0000-c000-000000000046"
        Public Const PS_PUBLIC_STRINGS_STR As String = "00020329-0000-0000-c000-000000000046"
        Public Const IID_IPersistMessage_STR As String = "0002032A-0000-0000-c000-000000000046"
        Public Const IID_IMAPIViewAdviseSink_STR As String = "0002032B-0000-0000-c000-000000000046"
        Public Const IID_IStreamDocfile_STR As String = "0002032C-0000-0000-c000-000000000046"
        ''' <summary>
        ''' The Exchange interface IDs do not follow the shared MAPI tail, so check them digit by
        ''' digit when editing.
        ''' </summary>
        Public Const IID_IExchangeFastTransfer_STR As String = "FF7DB070-A88A-11CD-9BC8-00AA002FC45A"
        Public Const IID_IExchangeExportChanges_STR As String = "a3ea9cc0-d1b2-11cd-80fc-00aa004bba0b"
        Public Const IID_IExchangeExportChanges2_STR As String = "387cebe0-f53f-11cf-a48f-00c04fd65595"
        Public Const IID_IExchangeExportChanges3_STR As String = "702e7f86-50a6-11d1-abd6-00a0c905660a"
        Public Const IID_IExchangeFavorites_STR As String = "CF4F3BC0-EC66-11CE-B31C-00AA00574CC6"
        Public Const IID_IStream_STR As String = "0000000C-0000-0000-C000-000000000046"
        Public Const IID_IStorage_STR As String = "0000000B-0000-0000-C000-000000000046"
        Public Const IID_IMAPIFormProp_STR As String = "0002032D-0000-0000-c000-000000000046"
        Public Const IID_IMAPIFormContainer_STR As String = "0002032E-0000-0000-c000-000000000046"
        Public Const IID_IMAPIFormAdviseSink_STR As String = "0002032F-0000-0000-c000-000000000046"
        Public Const IID_IStreamTnef_STR As String = "00020330-0000-0000-c000-000000000046"
        Public Const IID_IMAPIFormFactory_STR As String = "00020350-0000-0000-c000-000000000046"

        Public Const IID_IMAPIMessageSite_STR As String = "00020370-0000-0000-c000-000000000046"

        ''' <summary>
        ''' The five routing property sets run consecutively from 00020380 to 00020384.
        ''' </summary>
        Public Const PS_ROUTING_EMAIL_ADDRESSES_STR As String = "00020380-0000-0000-c000-000000000046"
        Public Const PS_ROUTING_ADDRTYPE_STR As String = "00020381-0000-0000-c000-000000000046"
        Public Const PS_ROUTING_DISPLAY_NAME_STR As String = "00020382-0000-0000-c000-000000000046"
        Public Const PS_ROUTING_ENTRYID_STR As String = "00020383-0000-0000-c000-000000000046"
        Public Const PS_ROUTING_SEARCH_KEY_STR As String = "00020384-0000-0000-c000-000000000046"
        Public Const IID_IPRProvider_STR As String = "000203F6-0000-0000-c000-000000000046"
        Public Const IID_IMAPIProfile_STR As String = "000203F7-0000-0000-c000-000000000046"
        Public Const IID_IExchangeModifyTable_STR As String = "2d734cb0-53fd-101b-b19d-08002b3056e3"

        ' |--------------------------------------------------------|
        ' | Property Sets (from WAB SDK doc, useful for WabObject) |
        ' |--------------------------------------------------------|

        Public Const PS_Appointment_STR As String = "00062002-0000-0000-C000-000000000046"
        ''' <summary>
        ''' These named-property sets are not declared in numeric order. Appointment is 00062002,
        ''' Task 00062003, Address 00062004 and Common 00062008, while Meeting follows a different
        ''' pattern altogether.
        ''' </summary>
        Public Const PS_Common_STR As String = "00062008-0000-0000-C000-000000000046"
        Public Const PS_Task_STR As String = "00062003-0000-0000-C000-000000000046"
        Public Const PS_Address_STR As String = "00062004-0000-0000-C000-000000000046"
        Public Const PS_Meeting_STR As String = "6ED8DA90-450B-101B-98DA-00AA003F1305"

        ' |--------------------------------------------------------|
        ' | Misc GUIDS from folk                                   |
        ' |--------------------------------------------------------|

        Public Const MUID_Contab_Folder_STR As String = "64A0A9D5-C2B2-405E-8C13-057D8B36C8F7"

    End Module
End Namespace
