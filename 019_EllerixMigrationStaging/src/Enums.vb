''' <summary>
''' Serializable enums for member result status and member type, numbered from one.
''' </summary>
<Serializable()>
Public Enum MemberResultStatus
    Completed = 1
    Failed = 2
End Enum
<Serializable()>
Public Enum Membertype
    NormalMember = 1
    NestedMember = 2
    RestrictionMember = 3
End Enum
