' Names MAPI property tags whose type is a 64-bit integer, held as Long values so callers can pass
' them wherever a property tag is expected. Each tag packs the property ID in its high 16 bits and
' the type in its low 16 bits, so all but one value end in 0014, matching PT_I8. Two naming
' schemes sit side by side, the PR_ names and the ptag names, and many members share a value.
Option Explicit On

Namespace Ellerix.CommonClasses.Exchange
''' <summary>
''' Some literals carry the &amp; suffix and some do not, but every value here is below
''' &amp;H80000000, so the Integer-typed ones widen to Long with the same positive value.
''' </summary>
Public Enum Int64Tags As Long
    ' The type part of a 64-bit integer tag, used as a mask.
    PT_I8 = &H14

	''' <summary>
	''' Several members share a value, for example PR_ADDRBOOK_MID and ptagAddrbookMID are both
	''' &amp;H674F0014, so Enum.ToString or Enum.GetName on such a value may return either name;
	''' compare numeric values, not names.
	''' </summary>
	PR_ADDRBOOK_MID = &H674F0014&
	PR_ASSOC_MESSAGE_SIZE_EXTENDED = &H66B40014&
	PR_ATTACH_ID = &H3F880014&
	PR_CATEG_ID = &H674B0014&
	PR_CONTAINER_MODIFY_VERSION = &H36140014&
	''' <summary>
	''' The leading zero of the high word is omitted: &amp;HE190014 splits into property ID
	''' &amp;H0E19 and type &amp;H0014.
	''' </summary>
	PR_CREATION_VERSION = &HE190014
	PR_CURRENT_VERSION = &HE000014
	PR_DELETED_ASSOC_MESSAGE_SIZE_EXTENDED = &H669D0014&
	PR_DELETED_MESSAGE_SIZE_EXTENDED = &H669B0014&
	PR_DELETED_NORMAL_MESSAGE_SIZE_EXTENDED = &H669C0014&
	PR_DID = &H3F800014&
	PR_DRAFTID = &H3F820014&
	PR_FID = &H67480014&
	PR_FILE_SIZE_EXTENDED = &H67470014&
	PR_INST_ID = &H674D0014&
	PR_LOCK_BRANCH_ID = &H38000014&
	PR_LOCK_RESOURCE_DID = &H38020014&
	PR_LOCK_RESOURCE_FID = &H38010014&
	PR_LOCK_RESOURCE_MID = &H38030014&
	PR_LOCK_RESOURCE_VID = &H38030014&
	PR_MEMBER_ID = &H66710014&
	PR_MESSAGE_SIZE_EXTENDED = &HE080014&
	PR_MID = &H674A0014&
	PR_MIME_SIZE_EXTENDED = &H67460014&
	PR_MODIFY_VERSION = &HE1A0014
	PR_NORMAL_MESSAGE_SIZE_EXTENDED = &H66B30014&
	PR_PARENT_CATEG_ID = &H674C0014&
	PR_PARENT_FID = &H67490014&
	PR_PROFILE_ADDR_TIMESTAMP = &H66860014&
	PR_REPLICA_VERSION = &H664B0014&
	PR_RULE_ID = &H66740014&
	PR_RULE_SERVER_RULE_ID = &H65A00014&
	PR_SEQID = &H3F810014&
	PR_SOURCE_FID = &HE5F0014
	ptagAddrbookMID = &H674F0014&
	ptagAssocMsgSizeExtended = &H66B40014&
	ptagAttachID = &H3F880014&
	ptagBID = &H38000014&
	ptagBranchConfigID = &H3F8B0014&
	ptagCategID = &H674B0014&
	ptagCDOExpansionMID = &HEFE0014
	ptagCn = &H67A40014&
	ptagCnMax = &H67E90014
	ptagCnMin = &H67E80014
	''' <summary>
	''' The low word is &amp;H1014, the multi-value flag &amp;H1000 plus PT_I8, so an exact
	''' comparison of the low 16 bits against PT_I8 fails for this member unless the &amp;H1000 bit
	''' is cleared first.
	''' </summary>
	ptagCnMv = &H67A61014&
	ptagCnSegmentStart = &H67A10014
	ptagDeletedAssocMessageSizeExtended = &H669D0014&
	ptagDeletedMessageSizeExtended = &H669B0014&
	ptagDeletedNormalMessageSizeExtended = &H669C0014&
	ptagDID = &H3F800014&
	ptagDRAFTID = &H3F820014&
	ptagEventFid = &H68090014
	ptagEventFidOld = &H680C0014
	ptagEventFidOldParent = &H680E0014
	ptagEventFidParent = &H680B0014
	ptagEventMid = &H680A0014
	ptagEventMidOld = &H680D0014
	ptagFID = &H67480014&
	ptagFolderSize = &H67300014&
	ptagFolderTreeRootFID = &H67A70014
	ptagIdBackfill = &H67A40014&
	ptagIndexAge = &H67ED0014&
	ptagInidNew = &H68000014
	ptagInstID = &H674D0014&
	ptagInternalFID = &H67650014&
	ptagLID = &H3F880014&
	ptagLockResourceDID = &H38020014&
	ptagLockResourceFID = &H38010014&
	ptagLockResourceVID = &H38030014&
	ptagMailboxLastUpdated = &H67740014
	ptagMemberId = &H66710014&
	ptagMessageSizeExtended = &HE080014&
	ptagMID = &H674A0014&
	ptagMidMic = &H67F30014
	ptagMidMost = &H67F40014
	ptagMidSegmentStart = &H67910014
	ptagNormalMsgSizeExtended = &H66B30014&
	ptagParentCategID = &H674C0014&
	ptagParentFID = &H67490014&
	ptagProfileAddrTimestamp = &H66860014&
	ptagPropGroupCn0 = &H67360014
	ptagPropGroupCn1 = &H67370014
	ptagPropGroupCn2 = &H67380014
	ptagPropGroupCn3 = &H67390014
	ptagPropGroupCn4 = &H673A0014
	ptagPropGroupCn5 = &H673B0014
	ptagPropGroupCn6 = &H673C0014
	ptagPropGroupCn7 = &H673D0014
	ptagPropGroupCnOther = &H67350014
	ptagPropGroupMapId = &H67340014
	ptagProvisionedFid = &H672F0014
	ptagReplicaVersion = &H664B0014&
	ptagRootFID = &H67640014
	ptagRuleFolderFID = &H67420014&
	ptagRuleId = &H66740014&
	ptagSearchedFID = &HE650014
	ptagSearchFID = &H67490014&
	ptagSEQID = &H3F810014&
	ptagServerRuleId = &H65A00014&
	ptagSourceFID = &HE5F0014
	ptagUnlockMid = &H68070014
	''' <summary>
	''' ptagVID repeats &amp;H3F880014, the value of ptagAttachID and ptagLID, so a Select Case on
	''' the value cannot tell these members apart.
	''' </summary>
	ptagVID = &H3F880014&
	ptagWatermark = &H681C0014
	ptagXID = &H674B0014&


End Enum
End Namespace
